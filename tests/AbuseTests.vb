''' <summary>
''' Runs the stub host on scripted console input: Run redirects the console, calls Main on App.dll
''' and returns every status line it printed, which each test compares whole.
''' </summary>
<TestClass>
Public Class AbuseTests
    Function Run(input As String) As String
        Dim out As New IO.StringWriter
        ' Main's read loop stops when this reader runs out.
        Console.SetIn(New IO.StringReader(input))
        Console.SetOut(out)
        GTA.Script.Main({"App.dll"})
        Return out.ToString()
    End Function

    <TestMethod>
    Sub LoadsAndBindsJ()
        Assert.AreEqual(", , wanted 0, fought by
reaction_angry_c of missroman4, Unarmed, wanted 0, fought by
", Run("K
J"))
    End Sub

    <TestMethod>
    Sub HotkeyProvokesNearPeds()
        Assert.AreEqual("reaction_angry_c of missroman4, Unarmed, wanted 2, fought by 1 2 3
bike_anim of bikeanim, -1, wanted 4, fought by 1 2 3
", Run("Cop 2 0 0
Civilian 0 1 0
Cop 0 0 5
Cop 0 0 0
Cop 8 0 0
Player 3 0 0
car
J
bike
J"))
    End Sub
End Class
