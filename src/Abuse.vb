' Plays an angry taunt when the bound key is pressed, then makes nearby peds attack the player.
' The constructor sets a 10 ms tick, preloads the wav and binds the key, falling back to J, to
' StartAbuse. StartAbuse chooses a bike or on-foot animation from the vehicle state, waits, plays
' the sound, then scans every ped in the world.
Imports System.Media
Imports System.Windows.Forms
Imports GTA

Public Class Abuse
    Inherits GTA.Script

    Dim AbuseAnimSet As New AnimationSet("missroman4")
    Private Abuseflags As AnimationFlags = 3328
    Dim AbuseSound As SoundPlayer
    Dim AbuseBikeAnimSet As New AnimationSet("bikeanim")

    Public Sub New()
        Me.Interval = 10

        AbuseSound = New SoundPlayer()
        AbuseSound.SoundLocation = ".\Scripts\AbuseSound.wav"
        ' Loading here reads the file once, so each Play later reuses it.
        AbuseSound.Load()

        BindKey(Settings.GetValueKey("Abuse", "HotKeys", Keys.J), AddressOf Me.StartAbuse)
    End Sub

    Private Sub Abuse_KeyDown(ByVal sender As Object, ByVal e As GTA.KeyEventArgs) Handles Me.KeyDown

    End Sub


    Private Sub StartAbuse()
        Player.Character.Weapons.Select(-1)

        Wait(100)
        ' On a bike only the bike animation plays, and no weapon is selected.
        If Exists(Player.Character.CurrentVehicle) AndAlso Player.Character.isInVehicle Then
            If Player.Character.CurrentVehicle.Model.isBike Then
                Player.Character.Animation.Play(AbuseBikeAnimSet, "bike_anim", 8, Abuseflags)
            End If
        End If
        If Exists(Player.Character.CurrentVehicle) AndAlso Player.Character.isInVehicle Then
            If Player.Character.CurrentVehicle.Model.isBike = False Then
                Player.Character.Weapons.Unarmed.Select()
                Player.Character.Animation.Play(AbuseAnimSet, "reaction_angry_c", 8, Abuseflags)
            End If

        End If
        ' Reached on foot, when there is no current vehicle.
        If Exists(Player.Character.CurrentVehicle) = False Then
            Player.Character.Weapons.Unarmed.Select()
            Player.Character.Animation.Play(AbuseAnimSet, "reaction_angry_c", 8, Abuseflags)

        End If

        Wait(500)
        AbuseSound.Play()

        For Each Ped As GTA.Ped In World.GetAllPeds()
            If Exists(Ped) Then
                If Ped.RelationshipGroup <> GTA.RelationshipGroup.Player Then
                    ' Only peds from 1 to 5 units away react, so a ped at 0.5 units is skipped.
                    If Player.Character.Position.DistanceTo(Ped.Position) <= 5.0F Then
                        If Player.Character.Position.DistanceTo(Ped.Position) >= 1.0F Then
                            Ped.Task.FightAgainst(Player.Character)
                            If Ped.RelationshipGroup = GTA.RelationshipGroup.Cop Then
                                ' Each cop in range adds one level, so two cops raise it by two.
                                Player.WantedLevel += 1
                            End If
                        End If
                    End If

                End If
            End If


        Next
    End Sub
End Class
