Imports Xunit

Public Class SerialEngineTests
    <Fact>
    Public Sub TrialKeyIsValidForThirtyDaysAndRefusesAlteredOrForeignKeys()
        Dim engine As New SerialEngine
        Dim key = engine.GenerateTrial()
        Assert.True(engine.isValid())
        Assert.False(engine.isExpired())
        Assert.Equal(30, engine.DaysRemaining())
        Assert.True(engine.Expires)

        ' Swaps the key's first letter or digit between A and B, so the altered key differs by one
        ' character and must fail validation.
        Dim i = key.IndexOf(key.First(Function(c) Char.IsLetterOrDigit(c)))
        engine.SerialKey = key.Substring(0, i) & If(key(i) = "A"c, "B", "A") & key.Substring(i + 1)
        Assert.False(engine.isValid())

        ' A key made under another secret phrase is refused.
        Dim other As New SKGL.Generate With {.secretPhase = "another phrase"}
        engine.SerialKey = other.doKey(30)
        Assert.False(engine.isValid())
    End Sub
End Class
