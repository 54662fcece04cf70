' Stands in for the game's .NET script hook (namespace GTA), which is not here. It holds only the
' members that fmxmod calls, on one tiny shared world: the ground is the plane Z = 0, the host
' (stubs/Game or a test) sets the world and fires ticks, and what a script does is recorded.
Namespace GTA

    Public Class Script
        Public Event Tick As EventHandler

        Public ReadOnly Property Player As Player
            Get
                Return Game.Player
            End Get
        End Property

        ''' <summary>The host fires one game tick.</summary>
        Public Sub DoTick()
            RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub

        Public Function Exists(ByVal obj As Object) As Boolean
            ' Only a null check in this stub; the script hook's Exists also checks that the game
            ' object is still present in the world.
            Return obj IsNot Nothing
        End Function

        ''' <summary>Returns at once; the host moves time on between ticks.</summary>
        Public Sub Wait(ByVal ms As Integer)
        End Sub
    End Class

    Public NotInheritable Class Game
        Public Shared Property Player As New Player
        Public Shared ReadOnly HeldKeys As New List(Of Keys)

        Public Shared Function isKeyPressed(ByVal key As Keys) As Boolean
            Return HeldKeys.Contains(key)
        End Function
    End Class

    Public Class Player
        Public Property Character As New Ped
    End Class

    Public Class Ped
        Public Property CurrentVehicle As Vehicle
        Public ReadOnly Property Animation As New PedAnimation
        Public ReadOnly Property Task As PedTasks
        ''' <summary>The time of the last forced ragdoll, 0 for none.</summary>
        Public Property RagdollTime As Integer
        Public ReadOnly Forces As New List(Of Vector3)

        Public Sub New()
            Task = New PedTasks(Animation)
        End Sub

        Public Function isInVehicle() As Boolean
            Return CurrentVehicle IsNot Nothing
        End Function

        Public Sub ForceRagdoll(ByVal ms As Integer, ByVal flag As Boolean)
            ' This stub only records the duration and ignores the flag; the game actually turns
            ' the ped into a ragdoll.
            RagdollTime = ms
        End Sub

        Public Sub ApplyForce(ByVal force As Vector3)
            ' The force is only recorded here, never applied; in the game, ApplyForce pushes the
            ' ped physically.
            Forces.Add(force)
        End Sub
    End Class

    Public Class PedTasks
        Private ReadOnly animation As PedAnimation

        Public Sub New(ByVal animation As PedAnimation)
            Me.animation = animation
        End Sub

        Public Sub ClearAllImmediately()
            animation.Name = Nothing
        End Sub
    End Class

    Public Class AnimationSet
        Public ReadOnly Property Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    <Flags>
    Public Enum AnimationFlags
        None = 0
    End Enum

    ''' <summary>The ped's one current animation; the host sets its Time.</summary>
    Public Class PedAnimation
        Public Property SetName As String
        Public Property Name As String
        Public Property Time As Double
        Public Property Speed As Single
        Public Property Flags As AnimationFlags
        Public Property PlayCount As Integer

        Public Sub Play(ByVal animSet As AnimationSet, ByVal name As String, ByVal speed As Single, ByVal flags As AnimationFlags)
            SetName = animSet.Name
            Me.Name = name
            Time = 0
            Me.Speed = speed
            Me.Flags = flags
            PlayCount += 1
        End Sub

        Public Function isPlaying(ByVal animSet As AnimationSet, ByVal name As String) As Boolean
            Return SetName = animSet.Name AndAlso Me.Name = name AndAlso Time < 1
        End Function

        Public Function GetCurrentAnimationTime(ByVal animSet As AnimationSet, ByVal name As String) As Double
            Return If(SetName = animSet.Name AndAlso Me.Name = name, Time, 0)
        End Function
    End Class

    Public Class Model
        Public ReadOnly Property Hash As Integer
        Public Property isBike As Boolean

        Public Sub New(ByVal name As String)
            ' This is .NET's string hash of the lowercased name, not the game's model hash, so it
            ' only matches other Model objects built by this stub.
            Hash = name.ToLowerInvariant().GetHashCode()
        End Sub
    End Class

    Public Class Vehicle
        Public ReadOnly Property Model As Model
        Public Property Position As Vector3
        Public Property Direction As New Vector3(0, 1, 0)
        Public Property Speed As Single
        Public Property isOnAllWheels As Boolean = True
        Public ReadOnly Forces As New List(Of Vector3)

        Public Sub New(ByVal model As Model)
            Me.Model = model
        End Sub

        ''' <summary>Turns an offset in the vehicle's frame (X right, Y forward, Z up) into a
        ''' world position.</summary>
        Public Function GetOffsetPosition(ByVal offset As Vector3) As Vector3
            ' Only Direction is used, so the vehicle is treated as having no roll; in the game,
            ' offsets follow the vehicle's full rotation.
            Dim front = Vector3.Normalize(Direction)
            Dim right = Vector3.Normalize(New Vector3(front.Y, -front.X, 0))
            Dim up As New Vector3(right.Y * front.Z - right.Z * front.Y, right.Z * front.X - right.X * front.Z, right.X * front.Y - right.Y * front.X)
            Return Position + right * offset.X + front * offset.Y + up * offset.Z
        End Function

        Public Sub ApplyForce(ByVal force As Vector3)
            ' The force is recorded only; the game would push the vehicle.
            Forces.Add(force)
        End Sub
    End Class

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared ReadOnly Property RelativeFront As New Vector3(0, 1, 0)
        Public Shared ReadOnly Property RelativeBack As New Vector3(0, -1, 0)
        Public Shared ReadOnly Property WorldDown As New Vector3(0, 0, -1)

        Public Shared Operator +(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator *(ByVal a As Vector3, ByVal scale As Single) As Vector3
            Return New Vector3(a.X * scale, a.Y * scale, a.Z * scale)
        End Operator

        Public Shared Function Normalize(ByVal a As Vector3) As Vector3
            Return a * (1 / a.DistanceTo(New Vector3))
        End Function

        Public Function DistanceTo(ByVal other As Vector3) As Single
            Return CSng(Math.Sqrt((X - other.X) ^ 2 + (Y - other.Y) ^ 2 + (Z - other.Z) ^ 2))
        End Function

        ''' <summary>The point straight below (or above) on the ground.</summary>
        Public Function ToGround() As Vector3
            Return New Vector3(X, Y, 0)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0}, {1}, {2})", X, Y, Z)
        End Function
    End Structure

    Public Class KeyEventArgs
        Inherits EventArgs
    End Class

    Public Class ConsoleEventArgs
        Inherits EventArgs
    End Class

    Public Class GraphicsEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace GTA.Native

    Public NotInheritable Class [Function]
        ''' <summary>Writes the native's name and arguments to the console.</summary>
        Public Shared Sub [Call](ByVal name As String, ByVal ParamArray args As Object())
            Console.WriteLine(name & " " & String.Join(" ", args))
        End Sub
    End Class

End Namespace
