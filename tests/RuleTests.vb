Imports System.Text.RegularExpressions

Public Class RuleTests
    ''' <summary>
    ''' Each case pairs a callsign with its expected prefix: a digit suffix replaces the area
    ''' (W1AW/4 gives W4), a country suffix takes area 1 unless it carries its own, listed suffixes
    ''' such as /p and /MM are dropped, and lowercase comes back uppercase.
    ''' </summary>
    <Theory>
    <InlineData("W1AW/4", "W4")>
    <InlineData("JA1ABC/VK", "VK1")>
    <InlineData("JA1ABC/VK2", "VK2")>
    <InlineData("ja1abc/p", "JA1")>
    <InlineData("DL1ABC/MM", "DL1")>
    <InlineData("3D2AG", "3D2")>
    <InlineData("ABCD", "ABCD")>
    Public Sub GetPrefixAppliesSuffix(callsign As String, prefix As String)
        ' The patterns btnStart_Click hands to GetPrefix.
        Assert.Equal(prefix, New frmMain().GetPrefix(callsign,
            New Regex("^[A-Z0-9]{1,3}([0-9]{1,2})", RegexOptions.IgnoreCase),
            New Regex("^([A-Z0-9]{1,3})([0-9]{1,2})$", RegexOptions.IgnoreCase),
            New Regex("^[A-Z0-9]{1,3}[0-9]{1,2}$", RegexOptions.IgnoreCase),
            {"P", "M", "MM", "AM", "QRP", "QRPP"}))
    End Sub

    <Fact>
    Public Sub LoadLookupTableKeepsFirstRowForCodeIgnoringCase()
        ' The second row repeats UA in lowercase and must lose to the first; each value joins the
        ' quoted entity, the zone and the name.
        Dim table = WriteInput("Entity,Note,Code,Zone,EntityName", "UA,,UA,16,European Russia", "R,,ua,17,Other", "UA9,,UA9,17,Asiatic Russia")
        Dim lookup = New frmMain().LoadLookupTable(table)
        Assert.Equal("""UA"",16,European Russia", lookup("Ua"))
        Assert.Equal("""UA9"",17,Asiatic Russia", lookup("UA9"))
    End Sub
End Class
