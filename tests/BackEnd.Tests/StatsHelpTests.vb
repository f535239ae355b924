Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports DbLogViewer

''' <summary>
''' Server Stats (the stats query behind the twelve labels), the upgrade check and download of
''' DLUpdater, and the licence key check.
''' </summary>
Public Class StatsHelpTests

    ''' <summary>
    ''' Rows at known ages: 2 in the last hour, 3 more in the last 12 hours, 3 older. Resync (as the
    ''' button does) fills the labels with the counts per period and severity.
    ''' </summary>
    <Theory, MemberData(NameOf(TestDb.ServerTypes), MemberType:=GetType(TestDb))>
    Public Sub Resync_ShowsTheCountsPerPeriodAndSeverity(serverType As SQLLibConnectionSettings.Server_Type_Enum)
        ProgramHost.FreshLogTable(serverType)
        ' severity, minutes ago
        For Each row In {({0, 5}), ({3, 30}), ({1, 120}), ({3, 400}), ({3, 700}), ({0, 800}), ({2, 3000}), ({1, 20000})}
            ProgramHost.AddLog(serverType, "StatsSource", "stats", row(0), row(1))
        Next

        Using f = ProgramHost.NewMainForm(serverType)
            ProgramHost.CallPrivate(f, "btnServerInfoResync_Click", f, EventArgs.Empty)

            Dim expected As New Dictionary(Of String, String) From {
                {"1_Debug", "1"}, {"1_Info", "0"}, {"1_Warning", "0"}, {"1_Error", "1"},
                {"12_Debug", "1"}, {"12_Info", "1"}, {"12_Warning", "0"}, {"12_Error", "3"},
                {"Total_Debug", "2"}, {"Total_Info", "2"}, {"Total_Warning", "1"}, {"Total_Error", "3"}}
            For Each kv In expected
                Assert.Equal(kv.Key & "=" & kv.Value, kv.Key & "=" & CType(ProgramHost.GetPrivate(f, "lblServerStats_" & kv.Key), Label).Text)
            Next
            Assert.Contains("Last synced with " & TestDb.Host, CType(ProgramHost.GetPrivate(f, "lblServerStatsLastSyncInfo"), Label).Text)
            Assert.False(CType(ProgramHost.GetPrivate(f, "UcServerInfo1"), Control).Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The version XML against the version the program passes (Application.ProductVersion, with
    ''' build metadata): a higher version is newer, the same one (also written with four parts)
    ''' is not, and a missing XML does not load.
    ''' </summary>
    <Theory>
    <InlineData("1.0.1", True, True)>
    <InlineData("1.0.0.0", True, False)>
    <InlineData(Nothing, False, False)>
    Public Sub LoadUpgradeXML_TellsWhetherTheLatestIsNewer(sLatest As String, bLoaded As Boolean, bNewer As Boolean)
        Dim sFolder = Path.Combine(Path.GetTempPath(), TestDb.UniqueName("upd"))
        Directory.CreateDirectory(sFolder)
        Dim sXml = Path.Combine(sFolder, "version.xml")
        If sLatest IsNot Nothing Then
            File.WriteAllText(sXml, "<version><latest>" & sLatest & "</latest><download>Setup.bin</download></version>")
        End If

        Dim ver As New DLUpdater("1.0.0+a02fe13c67593135e1f97033d2c762d453311f50")
        ver.xmlHttpPath = sXml
        Assert.Equal(bLoaded, ver.LoadUpgradeXML())
        Assert.Equal(bNewer, ver.IsUpdateRequired)
        Directory.Delete(sFolder, True)
    End Sub

    ''' <summary>
    ''' Upgrade downloads the file named in the XML into LocalFile, reporting progress up to 100 %
    ''' and success; a download that is missing completes with failure and no 100 %.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub DownloadNewVersion_CopiesTheFileWithProgress(bFileExists As Boolean)
        Dim sFolder = Path.Combine(Path.GetTempPath(), TestDb.UniqueName("upd"))
        Directory.CreateDirectory(sFolder)
        Dim sName = TestDb.UniqueName("Setup") & ".bin"
        Dim data(3 * 1024 * 1024 - 1) As Byte
        Call New Random(7).NextBytes(data)
        If bFileExists Then File.WriteAllBytes(Path.Combine(sFolder, sName), data)
        File.WriteAllText(Path.Combine(sFolder, "version.xml"), "<version><latest>9.0</latest><download>" & sName & "</download></version>")

        ' As on the form's thread: the WebClient's events come back through this context.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim ver As New DLUpdater("1.0")
        ver.xmlHttpPath = Path.Combine(sFolder, "version.xml")
        Assert.True(ver.LoadUpgradeXML())

        Dim progress As New List(Of Integer)
        Dim result As Boolean? = Nothing
        AddHandler ver.DownloadProgress, Sub(p) progress.Add(p)
        AddHandler ver.DownloadCompleted, Sub(ok) result = ok
        ver.DownloadNewVersion()
        Dim sw = Stopwatch.StartNew()
        While result Is Nothing AndAlso sw.ElapsedMilliseconds < 30000
            Application.DoEvents()
            Thread.Sleep(5)
        End While

        Assert.Equal(bFileExists, result.Value)
        If bFileExists Then
            Assert.Equal(100, progress.Last())
            Assert.Equal(data, File.ReadAllBytes(ver.LocalFile))
        Else
            Assert.DoesNotContain(100, progress)
        End If
        If File.Exists(ver.LocalFile) Then File.Delete(ver.LocalFile)
        Directory.Delete(sFolder, True)
    End Sub

    ''' <summary>
    ''' LoadKey as InitKey calls it: with no key file, and with a file that is not a key, the
    ''' answer is not valid and says why.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub LoadKey_WithoutAKey_IsNotValidWithAReason(bFilePresent As Boolean)
        Dim sFolder = Path.Combine(Path.GetTempPath(), TestDb.UniqueName("key"))
        Directory.CreateDirectory(sFolder)
        If bFilePresent Then File.WriteAllText(Path.Combine(sFolder, "DbLogViewer.key"), "not a key")

        Dim kh As New UCRepositoryWrapper.GalteZa.DLCoreEngineCs.DLKeyHandler
        kh.Product = UCRepositoryWrapper.GalteZa.Common.DLProductInfo.ProductsEnum.DbLogViewer
        kh.keyPath = sFolder
        Dim rd = kh.LoadKey()

        Assert.False(rd.IsValid)
        Assert.Contains("DbLogViewer.key", kh.InvalidKeyReason)
        Assert.Equal(UCRepositoryWrapper.GalteZa.DLCoreEngineCs.DLRegData.LicenseTypeEnum.None, rd.LicenseType)
        Directory.Delete(sFolder, True)
    End Sub

End Class
