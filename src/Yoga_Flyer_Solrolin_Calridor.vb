' Lets the player fly while holding a yoga pose: Z starts the animation and X clears all tasks.
' Each tick, W or E moves the character along the camera direction while the pose plays, scaled by
' the shared force field, and zeroes force when it doesn't.
Imports GTA
Imports GTA.Native
Imports System.Windows.Forms

Public Class Yoga_Flyer_Solrolin_Calridor
    Inherits Script
    Sub New()
        Interval = 10
    End Sub
    ''' <summary>
    ''' W raises this each tick; E resets it to 3.
    ''' </summary>
    Dim force As Double = 1

    Private Sub msgEX(ByVal sMsg As String, ByVal time As Integer)
        Native.Function.Call("PRINT_STRING_WITH_LITERAL_STRING_NOW", "STRING", sMsg, time, 1)
    End Sub

#Region "KeyBoard"
    Sub keyDown(ByVal sender As Object, ByVal e As GTA.KeyEventArgs) Handles MyBase.KeyDown

        Dim AnimFile As String = "yoga"
        Dim AnimSet As New AnimationSet("amb@arcade")

        If (e.Key = Keys.Z) Then

            Player.Character.Animation.Play(AnimSet, AnimFile, 8, AnimationFlags.Unknown01 + AnimationFlags.Unknown06)

        End If


        If (e.Key = Keys.X) Then
            Player.Character.Task.ClearAllImmediately()
        End If

    End Sub
#End Region


    Sub keyUp(ByVal sender As Object, ByVal e As GTA.KeyEventArgs) Handles MyBase.KeyUp

    End Sub
#Region "TICK"


    Private Sub general_tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Tick

        Dim AnimFile As String = "yoga"
        Dim AnimSet As New AnimationSet("amb@arcade")

        If (Game.isKeyPressed(Keys.W)) Then
            If (Player.Character.Animation.isPlaying(AnimSet, AnimFile)) Then
                ' Setting velocity directly replaces any current motion.
                Player.Character.Velocity = Game.CurrentCamera.Direction * CType(force, Single)
                Player.Character.Heading = Game.CurrentCamera.Heading
                ' From the starting value 1, three ticks of W give speeds 1, 1.3 and 1.6.
                force += 0.3
            Else
                force = 0
            End If
        End If

        If Game.isKeyPressed(Keys.E) Then
            If (Player.Character.Animation.isPlaying(AnimSet, AnimFile)) Then

                ' Motion is cancelled before the push, so the push starts from rest.
                Player.Character.Velocity = Vector3.Zero

                Player.Character.ApplyForce(Game.CurrentCamera.Direction * CType(force, Single))
                Player.Character.Heading = Game.CurrentCamera.Heading
                ' W is checked first, so holding both keys in one tick moves with the built-up
                ' force before E resets it to 3.
                force = 3
            Else
                If (force > 0) Then
                    force = 0
                End If
            End If
        End If

    End Sub
#End Region

    Private Sub console_CMD(ByVal sender As Object, ByVal e As ConsoleEventArgs) Handles MyBase.ConsoleCommand

    End Sub

    Private Sub GraphicsEventHandler(sender As Object, e As GTA.GraphicsEventArgs) Handles MyBase.PerFrameDrawing

    End Sub
End Class
