' The stand-in world of stubs/ScriptHookDotNet is shared, so every test stays in this one class.
Public Class FmxmodTests
    Private ReadOnly script As New fmxmod()
    Private ReadOnly rider As New Ped()

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh fmxmod, a fresh Ped and
    ''' no held keys; without this reset, the shared Game state from an earlier test would leak in.
    ''' </summary>
    Public Sub New()
        Game.Player.Character = rider
        Game.HeldKeys.Clear()
    End Sub

    ''' <summary>
    ''' Direction (1, 0, 0) makes the vehicle's forward the world +X axis, and the force checks
    ''' below rely on that.
    ''' </summary>
    Private Function Ride(ByVal modelName As String, ByVal isBike As Boolean, ByVal position As Vector3) As Vehicle
        rider.CurrentVehicle = New Vehicle(New Model(modelName) With {.isBike = isBike}) With {.Position = position, .Direction = New Vector3(1, 0, 0), .Speed = 20}
        Return rider.CurrentVehicle
    End Function

    ''' <summary>
    ''' Key 1 is held for a single tick and then released, so later ticks in a test see only the
    ''' running trick; Play left the animation's Time at 0 until the test sets it.
    ''' </summary>
    Private Function StartTrickAt(ByVal position As Vector3) As Vehicle
        Dim bike = Ride("sanchez", True, position)
        Game.HeldKeys.Add(Keys.D1)
        script.DoTick()
        Game.HeldKeys.Clear()
        Return bike
    End Function

    <Fact>
    Public Sub TrickKeyHighEnoughPlaysItsTrickOnce()
        Ride("sanchez", True, New Vector3(0, 0, 3))
        Game.HeldKeys.Add(Keys.D1)
        script.DoTick()
        Assert.Equal("fmx", rider.Animation.SetName)
        Assert.Equal("superman", rider.Animation.Name)
        Assert.Equal(16.0F, rider.Animation.Speed)
        Assert.Equal(8, CInt(rider.Animation.Flags))
        Assert.True(rider.Animation.isPlaying(New AnimationSet("fmx"), "superman"))

        ' Time 0.5 keeps the trick playing while key 1 is still held, so a PlayCount of 1 shows
        ' that a trick in progress is not restarted.
        rider.Animation.Time = 0.5
        script.DoTick()
        Assert.Equal(1, rider.Animation.PlayCount)
        Assert.Equal(0.5, rider.Animation.Time)
    End Sub

    <Fact>
    Public Sub NoTrickLowOnFootOnAnotherModelOrNotABike()
        ' Key 1 stays held through all four ticks: height 2, no vehicle, model pcj and a non-bike
        ' sanchez must each start nothing.
        Game.HeldKeys.Add(Keys.D1)
        Ride("sanchez", True, New Vector3(0, 0, 2))
        script.DoTick()
        rider.CurrentVehicle = Nothing
        script.DoTick()
        Ride("pcj", True, New Vector3(0, 0, 3))
        script.DoTick()
        Ride("sanchez", False, New Vector3(0, 0, 3))
        script.DoTick()
        Assert.Equal(0, rider.Animation.PlayCount)
    End Sub

    <Fact>
    Public Sub LandingLowDuringTrickThrowsRiderAlongTravel()
        Dim bike = StartTrickAt(New Vector3(0, 0, 5))
        ' Mid-trick the bike drops to height 1 and pitches nose-down along +X, so the expected
        ' rider force (12, 0, -17) points forward and down.
        bike.Position = New Vector3(3, 0, 1)
        bike.Direction = New Vector3(1, 0, -1)
        rider.Animation.Time = 0.5
        script.DoTick()

        Assert.False(rider.Animation.isPlaying(New AnimationSet("fmx"), "superman"))
        Assert.Equal(2000, rider.RagdollTime)
        Dim force = Assert.Single(rider.Forces)
        Assert.Equal(12, force.X, 3)
        Assert.Equal(0, force.Y, 3)
        Assert.Equal(-17, force.Z, 3)
    End Sub

    <Fact>
    Public Sub NoCrashLevelAboveLineOrLateInTrick()
        Dim bike = StartTrickAt(New Vector3(0, 0, 3))
        ' The first tick is at height 1.8 with a level Direction from Ride, and the second is at
        ' height 1 but at Time 0.9; neither tick may throw the rider.
        bike.Position = New Vector3(1, 0, 1.8)
        rider.Animation.Time = 0.5
        script.DoTick()
        bike.Position = New Vector3(2, 0, 1)
        rider.Animation.Time = 0.9
        script.DoTick()

        Assert.Equal(0, rider.RagdollTime)
        Assert.Empty(rider.Forces)
    End Sub

    <Fact>
    Public Sub ShiftWith1090PushesOnlyAnAirborneBike()
        ' At height 0.5, isOnAllWheels is still True from the Vehicle default, so no push is
        ' expected until it is set False; the single force then points along the +X heading.
        Dim bike = Ride("sanchez", True, New Vector3(0, 0, 0.5))
        Game.HeldKeys.AddRange({Keys.ShiftKey, CType(1090, Keys)})
        script.DoTick()
        Assert.Empty(bike.Forces)

        bike.isOnAllWheels = False
        script.DoTick()
        Dim force = Assert.Single(bike.Forces)
        Assert.Equal(New Vector3(10, 0, 0), force)
    End Sub
End Class
