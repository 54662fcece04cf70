' Adds freestyle motocross tricks to one bike model. On each script tick it first checks that the
' player is riding that model. It may then push the bike forward while it is airborne. Next it
' starts a trick animation from the "fmx" set when that trick's key is held high enough above the
' ground. If the bike touches down while a trick is still early in its playback, it throws the
' rider off as a ragdoll. The constructor fills the model, the animation set and the
' animation-name fields and hooks general_tick to Tick, so all later work runs inside
' general_tick. The only state carried from one tick to the next is lastBikePos, which supplies
' the direction of travel for the bail-out push.
Imports GTA.Native
Imports GTA
Imports System.Windows.Forms

Public Class fmxmod
    Inherits Script

    Dim force As Double


    ''' <summary>
    ''' A vehicle counts as the bike only when its model hash equals this model's hash, so any other
    ''' bike model fails the riding check in general_tick.
    ''' </summary>
    Dim modelBike As Model
    ''' <summary>
    ''' Every trick name below is looked up in this single animation set, whether to play it, to
    ''' test whether it is playing, or to read its current time.
    ''' </summary>
    Dim Animset As AnimationSet

    Dim superman As String
    Dim cordova As String
    Dim shaolin As String
    Dim tsunami As String
    Dim lazyboy As String
    Dim dead_body As String
    Dim striper As String
    Dim cliffhanger As String
    Dim chest_air As String
    Dim rocksolid As String
    Dim hart_attack As String
    Dim double_seat_grab As String
    Dim indian_seat_grab As String
    Dim onehand_indian_seat_grab As String
    Dim superman_seat_grab_indian As String
    Dim volt As String
    Dim scorpion As String
    Dim specialflip As String

    ''' <summary>
    ''' Holds the bike position from the end of the previous riding tick. Before any riding tick has
    ''' run it is the default zero vector, and it keeps its old value while the player is off the
    ''' bike.
    ''' </summary>
    Dim lastBikePos As Vector3

    ''' <summary>
    ''' Sets up everything general_tick reads. The names must be assigned before the first tick,
    ''' because an unassigned string would be passed to the animation calls.
    ''' </summary>
    Public Sub New()
        modelBike = New Model("sanchez")
        Animset = New AnimationSet("fmx")

        superman = "superman"
        cordova = "cordova"
        shaolin = "shaolin"
        tsunami = "tsunami"
        lazyboy = "lazyboy"
        dead_body = "dead_body"
        striper = "striper"
        cliffhanger = "cliffhanger"
        chest_air = "chest_air"
        rocksolid = "rocksolid"
        hart_attack = "hart_attack"
        double_seat_grab = "double_seat_grab"
        indian_seat_grab = "indian_seat_grab"
        onehand_indian_seat_grab = "onehand_indian_seat_grab"
        superman_seat_grab_indian = "superman_seat_grab_indian"
        volt = "volt"
        scorpion = "scorpion"
        specialflip = "specialflip"

        ' From here on, general_tick is the script's only driver. Tricks are detected by polling
        ' key state on each tick rather than through key events.
        AddHandler Tick, AddressOf general_tick
    End Sub

    ''' <summary>
    ''' This method and keyDown have empty bodies, so calling them changes nothing. Trick keys are
    ''' read with Game.isKeyPressed inside general_tick instead.
    ''' </summary>
    Public Sub keyUp(ByVal sender As Object, ByVal e As GTA.KeyEventArgs)
    End Sub

    Public Sub keyDown(ByVal sender As Object, ByVal e As GTA.KeyEventArgs)
    End Sub

    ''' <summary>
    ''' Works out the bike's tilt and height above ground, applies the optional air boost, and then
    ''' walks through all eighteen tricks in a fixed order. For each trick it either checks a
    ''' playing trick for a crash or starts that trick from its key. At the end it stores the bike
    ''' position for the next tick.
    ''' </summary>
    Private Sub general_tick(ByVal sender As Object, ByVal e As EventArgs)
        Dim Vehicle As GTA.Vehicle
        ' This is empty when the player is on foot, which is why Exists is tested first in the
        ' condition below.
        Vehicle = Player.Character.CurrentVehicle


        'Check if the player has a bike!
        Dim isPlayerRidingBike As Boolean
        ' AndAlso short-circuits, so Model.Hash is never read from a vehicle that does not exist.
        ' The condition requires the matching model, the player seated in it, and a bike model.
        If Exists(Vehicle) AndAlso Vehicle.Model.Hash = modelBike.Hash AndAlso Player.Character.isInVehicle() AndAlso Vehicle.Model.isBike Then
            isPlayerRidingBike = True
        Else
            isPlayerRidingBike = False
        End If

        If isPlayerRidingBike Then

            Dim front, back As Vector3
            Dim heightFront, heightBack As Single
            Dim distGroundInBetween As Double
            Dim throwForce As Vector3
            Dim power As Double

            ' These points sit one unit ahead of and behind the bike in its own frame, so they
            ' tilt with it. Comparing their heights shows whether the nose or the tail is dipping.
            front = Vehicle.GetOffsetPosition(Vector3.RelativeFront)
            back = Vehicle.GetOffsetPosition(Vector3.RelativeBack)

            ' Each height is the vertical gap from the point down to the ground below it. For
            ' example, a front point at Z 12.3 over ground at Z 11.8 gives 0.5.
            heightFront = System.Math.Abs(front.Z - front.ToGround.Z)
            heightBack = System.Math.Abs(back.Z - back.ToGround.Z)

            ' This is the distance from the bike's centre to the ground directly beneath it. It
            ' gates starting a trick (more than 2) and also signals a flat landing (less than
            ' 1.7).
            distGroundInBetween = Vehicle.Position.DistanceTo(Vehicle.Position.ToGround)
            power = 1

            ' The air boost needs Shift and a second key held together. That key is written as the
            ' raw key code 1090 and is kept as given.
            If GTA.Game.isKeyPressed(Keys.ShiftKey) AndAlso GTA.Game.isKeyPressed(CType(1090, Keys)) Then
                ' The boost applies only while at least one wheel is off the ground. It cannot be
                ' used to accelerate along the ground.
                If Not Vehicle.isOnAllWheels Then
                    power = 10
                    ' This pushes along the bike's facing direction scaled by 10. A direction of
                    ' (0, 1, 0) gives a push of (0, 10, 0).
                    Vehicle.ApplyForce(Vehicle.Direction * power)
                End If
            Else
                power = 0
            End If

            'Detect the current animation being played (Should prevent from playing animations whilst animation is running)

            If Player.Character.Animation.isPlaying(Animset, superman) Then
                ' The animation time is read only while the trick is playing. It decides whether
                ' the trick is still far enough from its end to count as unfinished.
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, superman)
                ' This is the bail-out test. The trick must be below time 0.9 and the bike must be
                ' landing badly. One case is a nose-down landing, such as a front height of 0.5
                ' with a back height of 2.4. The second is the mirror tail-down case. The third is
                ' a centre within 1.7 of the ground. A trick at 0.9 or later lands cleanly
                ' whatever the bike's angle.
                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    ' The push follows the bike's travel since the last tick, scaled by its speed,
                    ' with one unit added downward. Moving from (0,0,5) to (0,3,5) at speed 20
                    ' gives (0,1,0)*20 + (0,0,-1) = (0,20,-1).
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    ' The order matters here. The trick and the riding task are cleared first,
                    ' then a ragdoll is forced with duration 2000, and only after that is the push
                    ' applied to the character.
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D1)) Then
                ' Tricks start only when the bike's centre is more than 2 above the ground.
                ' Between 1.7 and 2 a trick can neither start nor trigger the low-centre bail-out.
                If (distGroundInBetween > 2) Then
                    ' The superman trick is played with the value 16 in the third argument, where
                    ' most tricks pass 8. Tsunami, hart_attack and double_seat_grab also pass 16.
                    Player.Character.Animation.Play(Animset, superman, 16, CType(8, GTA.AnimationFlags))
                    ' Wait pauses this whole tick handler for 200 ms. The tricks checked after
                    ' this one and the lastBikePos update are delayed, so the next travel
                    ' direction spans that pause.
                    Wait(200)
                End If


            End If

            ' Waiting a 1/5 of a second allows time to remain in superman (should work on this a little bit more)


            ' Let's explore this alot, FUN to say the least.

            If Player.Character.Animation.isPlaying(Animset, cordova) Then

                ' Cordova repeats the superman crash check with its own animation time. Each trick
                ' reads only its own time, so several playing tricks are judged independently.
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, cordova)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D2)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, cordova, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Shaolin uses key 3 and the shared landing thresholds of 0.9, 0.7, 2 and 1.7.
            ' Changing those limits means editing every trick block, because each one repeats
            ' them.
            If Player.Character.Animation.isPlaying(Animset, shaolin) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, shaolin)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D3)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, shaolin, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Tsunami uses key 4 and, like superman, passes 16 to Play.
            If Player.Character.Animation.isPlaying(Animset, tsunami) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, tsunami)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D4)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, tsunami, 16, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' Lazyboy uses key 5. It is the only trick started with flag value 1, while every
            ' other trick passes 8.
            If Player.Character.Animation.isPlaying(Animset, lazyboy) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, lazyboy)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D5)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, lazyboy, 8, CType(1, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' dead body - Impossible to force ragdoll, I think the ragdoll resistance, when you're already playing an animation, is too high. (Clear animation tasks immediately before, maybe?)

            If Player.Character.Animation.isPlaying(Animset, dead_body) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, dead_body)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D6)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, dead_body, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Striper uses key 7.
            If Player.Character.Animation.isPlaying(Animset, striper) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, striper)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D7)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, striper, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' Cliffhanger uses key 8.
            If Player.Character.Animation.isPlaying(Animset, cliffhanger) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, cliffhanger)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D8)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, cliffhanger, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' Chest_air uses key 9.
            If Player.Character.Animation.isPlaying(Animset, chest_air) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, chest_air)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D9)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, chest_air, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Rocksolid uses key 0, the last of the digit keys. The following tricks are bound to
            ' letters.
            If Player.Character.Animation.isPlaying(Animset, rocksolid) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, rocksolid)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.D0)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, rocksolid, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Hart_attack uses Q and passes 16 to Play.
            If Player.Character.Animation.isPlaying(Animset, hart_attack) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, hart_attack)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.Q)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, hart_attack, 16, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Double_seat_grab uses E and passes 16 to Play.
            If Player.Character.Animation.isPlaying(Animset, double_seat_grab) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, double_seat_grab)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.E)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, double_seat_grab, 16, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' Indian_seat_grab uses R.
            If Player.Character.Animation.isPlaying(Animset, indian_seat_grab) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, indian_seat_grab)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.R)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, indian_seat_grab, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Onehand_indian_seat_grab uses T.
            If Player.Character.Animation.isPlaying(Animset, onehand_indian_seat_grab) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, onehand_indian_seat_grab)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.T)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, onehand_indian_seat_grab, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Superman_seat_grab_indian uses Y.
            If Player.Character.Animation.isPlaying(Animset, superman_seat_grab_indian) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, superman_seat_grab_indian)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.Y)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, superman_seat_grab_indian, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If


            ' Volt uses U.
            If Player.Character.Animation.isPlaying(Animset, volt) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, volt)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.U)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, volt, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' Scorpion uses I.
            If Player.Character.Animation.isPlaying(Animset, scorpion) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, scorpion)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.I)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, scorpion, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' Specialflip uses O and is the last trick checked on each tick. If several keys are
            ' held together, the tricks start in this fixed order, each followed by its own 200 ms
            ' wait.
            If Player.Character.Animation.isPlaying(Animset, specialflip) Then
                Dim currentTime As Double = Player.Character.Animation.GetCurrentAnimationTime(Animset, specialflip)

                If currentTime < 0.9 AndAlso ((heightFront <= 0.7 AndAlso heightBack > 2) OrElse (heightBack <= 0.7 AndAlso heightFront > 2) OrElse distGroundInBetween < 1.7) Then
                    throwForce = Vector3.Normalize(Vehicle.Position - lastBikePos) * (Vehicle.Speed) + Vector3.WorldDown
                    Player.Character.Task.ClearAllImmediately()
                    Player.Character.ForceRagdoll(2000, True)
                    Player.Character.ApplyForce(throwForce)
                End If
            ElseIf (GTA.Game.isKeyPressed(Keys.O)) Then
                If (distGroundInBetween > 2) Then
                    Player.Character.Animation.Play(Animset, specialflip, 8, CType(8, GTA.AnimationFlags))
                    Wait(200)
                End If

            End If

            ' This runs only at the end of a riding tick. Every throwForce computed above
            ' therefore compares against the previous tick's position; storing it earlier would
            ' make the travel difference zero.
            lastBikePos = Vehicle.Position
        End If


    End Sub

    Private Sub console_CMD(ByVal sender As Object, ByVal e As GTA.ConsoleEventArgs)

    End Sub

    Private Sub GraphicsEventHandler(ByVal sender As System.Object, ByVal e As GTA.GraphicsEventArgs)

    End Sub

    ''' <summary>
    ''' Shows sMsg on screen at once through the native print call. It uses the "STRING" text type
    ''' and passes time through unchanged as the call's duration argument.
    ''' </summary>
    Private Sub msg(ByVal sMsg As String, ByVal time As Integer)
        Native.Function.Call("PRINT_STRING_WITH_LITERAL_STRING_NOW", "STRING", sMsg, time, 1)
    End Sub

End Class
