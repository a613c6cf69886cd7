Imports System.Collections.ObjectModel

<TestFixture>
Public Class CommandSwitchTests

    Private Shared Sub SetArgs(ByVal ParamArray args() As String)
        CommandSwitch.SetArgs(New ReadOnlyCollection(Of String)(args))
    End Sub

    <Test>
    Public Sub SetArgs_MatchesTheSwitchInAnyCaseAndKeepsTheValueAsTyped()
        ' "/CM:" matches the cm switch despite its case. The value "exp" maps to the export key,
        ' and "/dm:" with nothing after the colon still counts, giving 3 switches and an empty
        ' DebugMode.
        SetArgs("/CM:exp", "/kn:Key1", "/dm:")

        Assert.That(CommandSwitch.Count, [Is].EqualTo(3))
        Assert.That(CommandSwitch.CtlMode, [Is].EqualTo(SharedParameter.KeyExport))
        Assert.That(CommandSwitch.KeyName, [Is].EqualTo("Key1"))
        Assert.That(CommandSwitch.DebugMode, [Is].Empty)
    End Sub

    <Test>
    Public Sub SetArgs_RefusesAnUnknownSwitchAndAnArgumentShorterThanASwitch()
        ' An unknown switch name and an argument too short to hold a switch fail with different
        ' exception types.
        Assert.Throws(Of ArgumentException)(Sub() SetArgs("/xx:1"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() SetArgs("/c"))
    End Sub

End Class
