' Stand-in for the game and its script host: a world in memory, and Main for the host.
' Settings, Unarmed and Model are their owners.
Public Class Script
    Public Shared Player As Player
    Public Interval As Integer, Settings As Script = Me
    Public Event KeyDown(sender As Object, e As KeyEventArgs)
    Dim Bound As New Dictionary(Of Keys, Action)

    Sub BindKey(key As Keys, action As Action)
        Bound(key) = action
    End Sub

    Sub Wait(ms As Integer)
        ' Only sleeps this thread, whereas the real host's Wait lets the game run on meanwhile.
        Threading.Thread.Sleep(ms)
    End Sub

    Function Exists(thing As Object) As Boolean
        ' Only checks for null, unlike the game's Exists, which is false once the entity is gone
        ' from the world.
        Return thing IsNot Nothing
    End Function

    Function GetValueKey(name As String, category As String, def As Keys) As Keys
        Dim file = "Scripts/" & [GetType]().Name & ".ini", key As Keys
        Return If(IO.File.Exists(file) AndAlso [Enum].TryParse(Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(file), "\[" & category & "][^[]*\n" & name & "=(\w+)").Groups(1).Value, key), key, def)
    End Function

    Shared Sub Main(args As String())
        Player = New Player
        Dim c = Player.Character, key As Keys, scripts = (From t In Reflection.Assembly.LoadFrom(args(0)).GetTypes() Where t.IsSubclassOf(GetType(Script)) Select Activator.CreateInstance(t)).ToList(), line = Console.ReadLine()
        Peds = New List(Of Ped) From {c}
        Do Until line Is Nothing
            Dim p = Split(line)
            If p.Length = 4 Then
                Peds.Add(New Ped With {.RelationshipGroup = [Enum].Parse(GetType(RelationshipGroup), p(0)), .Position = New Vector3 With {.X = p(1), .Y = p(2), .Z = p(3)}})
            ElseIf line = "car" Or line = "bike" Then
                c.CurrentVehicle = New Vehicle With {.isBike = line = "bike"}
                c.isInVehicle = True
            Else
                [Enum].TryParse(line, key)
                For Each s As Script In scripts
                    ' Raised for every input line with an empty KeyEventArgs, unlike the real
                    ' host, which raises it per key press and names the key.
                    s.KeyDownEvent?.Invoke(s, New KeyEventArgs)
                    If s.Bound.ContainsKey(key) Then s.Bound(key)()
                Next
                Console.WriteLine($"{c.Animation.Playing}, {c.Weapons.InHand}, wanted {Player.WantedLevel}, fought by{String.Concat(From x In Peds Where x.Task.Fighting Is c Select " " & Peds.IndexOf(x))}")
            End If
            line = Console.ReadLine()
        Loop
    End Sub
End Class

Public Class KeyEventArgs
End Class

Public Class Player
    Public Character As New Ped With {.RelationshipGroup = RelationshipGroup.Player}, WantedLevel As Integer
End Class

Public Enum RelationshipGroup
    Civilian
    Player
    Cop
End Enum

Public Class Ped
    Public Position As Vector3, RelationshipGroup As RelationshipGroup, CurrentVehicle As Vehicle, isInVehicle As Boolean
    Public Weapons As New Weapons, Animation As New Actions, Task As New Actions
End Class

Public Structure Vector3
    Public X, Y, Z As Single

    Function DistanceTo(other As Vector3) As Single
        Return Math.Sqrt((X - other.X) ^ 2 + (Y - other.Y) ^ 2 + (Z - other.Z) ^ 2)
    End Function
End Structure

Public Class Vehicle
    Public Model As Vehicle = Me, isBike As Boolean
End Class

Public Class Weapons
    Public InHand As Object, Unarmed As Weapons = Me

    Sub [Select](Optional weapon As Object = "Unarmed")
        InHand = weapon
    End Sub
End Class

Public Class Actions
    Public Playing As String, Fighting As Ped

    Sub Play(animSet As AnimationSet, name As String, speed As Single, flags As AnimationFlags)
        Playing = name & " of " & animSet.Name
    End Sub

    Sub FightAgainst(target As Ped)
        Fighting = target
    End Sub
End Class

Public Class AnimationSet
    Public Name As String

    Sub New(name As String)
        Me.Name = name
    End Sub
End Class

Public Enum AnimationFlags
    None
End Enum

Public Module World
    Public Peds As List(Of Ped)

    Function GetAllPeds() As List(Of Ped)
        Return Peds
    End Function
End Module
