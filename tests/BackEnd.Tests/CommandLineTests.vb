Imports UCRepositoryWrapper.GalteZa.Common

''' <summary>
''' The /connect:{guid} argument as GetAutoConnectServerAddress reads it.
''' </summary>
Public Class CommandLineTests

    <Fact>
    Public Sub ConnectArgument_GivesTheRepositoryGuid_WithOrWithoutBraces()
        Dim cf As New DLCommonFunctions
        Dim gServer = Guid.NewGuid
        ' The GUID is upper-cased and wrapped in braces, and another switch comes before it, so
        ' the lookup has to find /connect among other arguments and accept this form.
        Dim args = {"DbLogViewer.exe", "/server=db1", "/connect:{" & gServer.ToString.ToUpper & "}"}

        Assert.NotNull(cf.ParseCommandLineArgs(args, "/connect"))
        ' Braces are stripped before IsGuid and the Guid constructor, so both the braced and bare
        ' forms reduce to the same text.
        Dim s = cf.ParseCommandLineValues(args, "/connect", ":", False).Replace("{", "").Replace("}", "")
        Assert.True(cf.IsGuid(s))
        Assert.Equal(gServer, New Guid(s))

        ' Without braces, the value after the colon comes back unchanged.
        Assert.Equal(gServer.ToString, cf.ParseCommandLineValues({"/connect:" & gServer.ToString}, "/connect", ":", False))
        ' With no /connect argument, the lookup gives Nothing rather than an empty string.
        Assert.Null(cf.ParseCommandLineArgs({"DbLogViewer.exe", "/server=db1"}, "/connect"))
    End Sub

End Class
