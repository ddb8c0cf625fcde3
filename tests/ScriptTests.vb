Imports GTA
Imports System.Windows.Forms
Imports Xunit

' One class, since the held keys and the camera belong to the one game.
Public Class ScriptTests
    ''' <summary>
    ''' Drives the script one frame at a time and checks the pose animation and the character's
    ''' velocity and heading. Xunit builds a new instance for each test, so the script starts fresh,
    ''' but the camera is shared.
    ''' </summary>
    Private ReadOnly script As New Yoga_Flyer_Solrolin_Calridor

    Public Sub New()
        ' The shared camera would otherwise keep an earlier test's heading; heading 0 points
        ' flight along +Y.
        Game.CurrentCamera.Heading = 0
    End Sub

    Private Function Frame(ParamArray keys As Keys()) As Ped
        ' Keys left out count as released, so repeating a key across frames raises KeyDown only
        ' once.
        script.PlayFrame(keys)
        Return script.Player.Character
    End Function

    Private Function InPose() As Boolean
        Return script.Player.Character.Animation.isPlaying(New AnimationSet("amb@arcade"), "yoga")
    End Function

    <Fact>
    Public Sub ZStartsThePose()
        Frame(Keys.Z)
        Assert.True(InPose())
    End Sub

    <Fact>
    Public Sub WInThePoseFliesAlongTheCameraFasterEachTick()
        Frame(Keys.Z)
        Game.CurrentCamera.Heading = 90
        ' At heading 90 the camera direction is (-1,0,0), so flight shows on X while Y stays zero.
        Assert.Equal(-1, Frame(Keys.W).Velocity.X, 5)
        Dim ped = Frame(Keys.W)
        Assert.Equal(-1.3, ped.Velocity.X, 5)
        Assert.Equal(0, ped.Velocity.Y, 5)
        Assert.Equal(90, ped.Heading)
    End Sub

    <Fact>
    Public Sub EInThePosePushesFromRestThenWithThree()
        Frame(Keys.Z)
        Frame(Keys.W)
        Assert.Equal(1.3, Frame(Keys.E).Velocity.Y, 5)
        Assert.Equal(3, Frame(Keys.E).Velocity.Y, 5)
        Assert.Equal(3, Frame(Keys.W).Velocity.Y, 5)
    End Sub

    <Fact>
    Public Sub XEndsThePoseAndFlightSoTheNextFlightStartsFromZero()
        Frame(Keys.Z)
        Frame(Keys.W)
        Frame(Keys.X)
        Assert.False(InPose())
        Assert.Equal(1, Frame(Keys.W).Velocity.Y, 5)
        Frame(Keys.Z)
        Assert.Equal(0, Frame(Keys.W).Velocity.Y, 5)
        Assert.Equal(0.3, Frame(Keys.W).Velocity.Y, 5)
    End Sub
End Class
