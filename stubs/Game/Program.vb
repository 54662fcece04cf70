' Stands in for the game and its script hook's loader, which are not here. It loads a built script
' dll, creates every GTA.Script in it as the hook does with its scripts folder, and plays a ride
' read from standard input on the stand-in world of stubs/ScriptHookDotNet: one game tick a line,
' words name=value setting the world before that tick, '#' starting a comment. After each tick it
' prints the animation playing and what the scripts did on that tick.
Module Program

    Sub Main(ByVal args As String())
        Dim scripts As New List(Of Script)
        For Each type In Assembly.LoadFrom(args(0)).GetTypes()
            If type.IsSubclassOf(GetType(Script)) Then scripts.Add(CType(Activator.CreateInstance(type), Script))
        Next

        Dim rider = Game.Player.Character
        Dim isBike = True, wheels = True
        Dim speed As Single = 0
        Dim position As New Vector3(0, 0, 0)
        Dim direction As New Vector3(0, 1, 0)
        Dim tick = 0
        Dim line = Console.ReadLine()
        Do While line IsNot Nothing
            line = line.Split("#"c)(0).Trim()
            If line <> "" Then
                Dim modelName As String = Nothing
                For Each word In line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim name = word.Split("="c)(0), value = word.Substring(name.Length + 1)
                    Select Case name
                        Case "model" : modelName = value
                        Case "bike" : isBike = (value = "yes")
                        Case "pos" : position = ParseVector(value)
                        Case "dir" : direction = ParseVector(value)
                        Case "speed" : speed = Single.Parse(value, CultureInfo.InvariantCulture)
                        Case "wheels" : wheels = (value = "yes")
                        Case "time" : rider.Animation.Time = Double.Parse(value, CultureInfo.InvariantCulture)
                        Case "keys"
                            Game.HeldKeys.Clear()
                            For Each key In value.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                                Game.HeldKeys.Add(CType([Enum].Parse(GetType(Keys), key, True), Keys))
                            Next
                        Case Else : Throw New FormatException("unknown word: " & word)
                    End Select
                Next
                If modelName = "none" Then
                    rider.CurrentVehicle = Nothing
                ElseIf modelName IsNot Nothing Then
                    rider.CurrentVehicle = New Vehicle(New Model(modelName))
                End If
                Dim bike = rider.CurrentVehicle
                If bike IsNot Nothing Then
                    bike.Model.isBike = isBike
                    bike.Position = position
                    bike.Direction = direction
                    bike.Speed = speed
                    bike.isOnAllWheels = wheels
                    bike.Forces.Clear()
                End If
                rider.Forces.Clear()
                rider.RagdollTime = 0
                Dim plays = rider.Animation.PlayCount

                For Each script In scripts
                    ' Every script gets exactly one Tick per input line, in load order, with no
                    ' clock running between them, unlike the script hook, which raises Tick from a
                    ' timer.
                    script.DoTick()
                Next

                tick += 1
                Dim animation = rider.Animation
                Dim report = "tick " & tick & ": playing " & If(animation.Name IsNot Nothing AndAlso animation.Time < 1, String.Format(CultureInfo.InvariantCulture, "{0}/{1} at {2}", animation.SetName, animation.Name, animation.Time), "none")
                If animation.PlayCount > plays Then report &= String.Format(CultureInfo.InvariantCulture, "; started {0}/{1} speed {2} flags {3}", animation.SetName, animation.Name, animation.Speed, CInt(animation.Flags))
                If rider.RagdollTime > 0 Then report &= "; ragdoll " & rider.RagdollTime & " ms"
                For Each force In rider.Forces
                    report &= "; rider force " & force.ToString()
                Next
                If bike IsNot Nothing Then
                    For Each force In bike.Forces
                        report &= "; bike force " & force.ToString()
                    Next
                End If
                Console.WriteLine(report)
            End If
            line = Console.ReadLine()
        Loop
    End Sub

    Private Function ParseVector(ByVal text As String) As Vector3
        Dim parts = text.Split(","c).Select(Function(part) Single.Parse(part, CultureInfo.InvariantCulture)).ToArray()
        Return New Vector3(parts(0), parts(1), parts(2))
    End Function

End Module
