' A stand-in for the game and its .NET script hook, not either of them: only the members the script
' calls, doing the plain work their names say, and a program that plays the hook's part.
Imports System.Globalization
Imports System.Windows.Forms

Namespace GTA
    Public Class Script
        Public Property Interval As Integer
        Public ReadOnly Property Player As New Player
        Public Event KeyDown(sender As Object, e As KeyEventArgs)
        Public Event KeyUp(sender As Object, e As KeyEventArgs)
        Public Event Tick As EventHandler
        Public Event ConsoleCommand(sender As Object, e As ConsoleEventArgs)
        Public Event PerFrameDrawing(sender As Object, e As GraphicsEventArgs)
        Private held As New List(Of Keys)

        ''' <summary>Plays one frame as the game does, with these keys held during it.</summary>
        Public Sub PlayFrame(keys As IEnumerable(Of Keys))
            For Each key In keys.Except(held)
                RaiseEvent KeyDown(Me, New KeyEventArgs With {.Key = key})
            Next
            For Each key In held.Except(keys)
                RaiseEvent KeyUp(Me, New KeyEventArgs With {.Key = key})
            Next
            held = keys.ToList()
            Game.Held = held
            RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class KeyEventArgs
        Public Key As Keys
    End Class

    Public Class ConsoleEventArgs
    End Class

    Public Class GraphicsEventArgs
    End Class

    Public Class Player
        Public ReadOnly Property Character As New Ped
    End Class

    Public Class Ped
        Public Property Velocity As Vector3
        Public Property Heading As Single
        Public ReadOnly Property Animation As New PedAnimation
        Public ReadOnly Property Task As New PedTasks With {.Animation = Animation}

        ''' <summary>Adds the force to the velocity, for a unit mass.</summary>
        Public Sub ApplyForce(force As Vector3)
            Velocity += force
        End Sub
    End Class

    Public Class PedAnimation
        ''' <summary>The playing animation as set/name, or Nothing.</summary>
        Public Playing As String

        Public Sub Play(animSet As AnimationSet, name As String, speed As Single, flags As AnimationFlags)
            Playing = animSet.Name & "/" & name
        End Sub

        Public Function isPlaying(animSet As AnimationSet, name As String) As Boolean
            Return Playing = animSet.Name & "/" & name
        End Function
    End Class

    Public Class PedTasks
        Friend Animation As PedAnimation

        Public Sub ClearAllImmediately()
            Animation.Playing = Nothing
        End Sub
    End Class

    Public Class AnimationSet
        Public ReadOnly Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    <Flags> Public Enum AnimationFlags
        Unknown01 = 1
        Unknown06 = 1 << 5
    End Enum

    Public Structure Vector3
        Public X, Y, Z As Single
        Public Shared ReadOnly Zero As Vector3

        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared Operator *(v As Vector3, f As Single) As Vector3
            Return New Vector3(v.X * f, v.Y * f, v.Z * f)
        End Operator

        Public Shared Operator +(a As Vector3, b As Vector3) As Vector3
            Return New Vector3(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
    End Structure

    Public Class Camera
        ''' <summary>Degrees; the host sets it.</summary>
        Public Property Heading As Single

        ''' <summary>The level unit vector of the heading: 0 looks along +Y, 90 along -X.</summary>
        Public ReadOnly Property Direction As Vector3
            Get
                Dim h = Heading * Math.PI / 180
                Return New Vector3(CSng(-Math.Sin(h)), CSng(Math.Cos(h)), 0)
            End Get
        End Property
    End Class

    Public Class Game
        Friend Shared Held As New List(Of Keys)
        Public Shared ReadOnly Property CurrentCamera As New Camera

        Public Shared Function isKeyPressed(key As Keys) As Boolean
            Return Held.Contains(key)
        End Function
    End Class

    ''' <summary>The hook's part: loads a script assembly, creates its scripts and plays the frames
    ''' read from standard input, a line a frame.</summary>
    Module Host
        Sub Main(args As String())
            Dim scripts = (From type In Reflection.Assembly.LoadFrom(args(0)).GetTypes()
                           Where type.IsSubclassOf(GetType(Script))
                           Select CType(Activator.CreateInstance(type), Script)).ToList()
            Dim line = Console.ReadLine()
            Do Until line Is Nothing
                Dim keys As New List(Of Keys)
                For Each word In line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim heading As Single, key As Keys
                    If Single.TryParse(word, NumberStyles.Float, CultureInfo.InvariantCulture, heading) Then
                        Game.CurrentCamera.Heading = heading
                    ElseIf [Enum].TryParse(word, True, key) Then
                        keys.Add(key)
                    Else
                        Console.Error.WriteLine("not a key or a heading: " & word)
                    End If
                Next
                For Each script In scripts
                    Threading.Thread.Sleep(script.Interval)
                    script.PlayFrame(keys)
                    Dim ped = script.Player.Character
                    Console.WriteLine(String.Format(CultureInfo.InvariantCulture, "anim={0} velocity={1:0.00},{2:0.00},{3:0.00} heading={4:0.00}",
                                                    If(ped.Animation.Playing, "none"), ped.Velocity.X, ped.Velocity.Y, ped.Velocity.Z, ped.Heading))
                Next
                line = Console.ReadLine()
            Loop
        End Sub
    End Module
End Namespace

Namespace GTA.Native
    Public Class [Function]
        ''' <summary>Stands in for the game running a native: writes its name and arguments.</summary>
        Public Shared Sub [Call](name As String, ParamArray args As Object())
            Console.WriteLine(name & " " & String.Join(" ", args))
        End Sub
    End Class
End Namespace
