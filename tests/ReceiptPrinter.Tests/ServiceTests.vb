Imports System.IO
Imports System.Threading
Imports System.Web.Services.Protocols

''' <summary>
''' The web-service stand-in, started for a test class on the port the clients' settings name,
''' with an update folder holding a ver.xml and one file.
''' </summary>
Public Class ServiceStandIn
    Implements IDisposable

    ''' <summary>
    ''' A unique folder for each fixture instance; the server writes its ping log inside it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "upd" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Log As String = Path.Combine(Folder, "ad.log")
    Private ReadOnly server As Process

    ''' <summary>
    ''' Writes a ver.xml offering version 2.5 of two files, a 3000-byte dll and a short help text.
    ''' The server is started with the port, folder and log, and its first output line is read so
    ''' the tests wait until it is ready.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "ver.xml"), "<up bb=""2.5"" sm=""新版本""><cn name=""ReceiptPrinter.dll"" bb=""2.5"" /><cn name=""帮助.txt"" bb=""1.0"" /></up>")
        File.WriteAllBytes(Path.Combine(Folder, "ReceiptPrinter.dll"), Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray())
        File.WriteAllText(Path.Combine(Folder, "帮助.txt"), "帮助")
        server = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebServices.exe"), "8765", """" & Folder & """", """" & Log & """"})) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' Killing the server and waiting for it to exit frees the port for the next fixture.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub
End Class

Public Class ServiceTests
    Inherits AddInTest
    Implements IClassFixture(Of ServiceStandIn)

    Private ReadOnly stand As ServiceStandIn

    Public Sub New(ByVal stand As ServiceStandIn)
        Me.stand = stand
    End Sub

    <Fact>
    Sub TheSessionServiceGivesCodesAndRefusesEverySignIn()
        ' GetCode gives four digits. Both sign-ins come back with an AuthError, CheckStatus is
        ' False, and ReadAccount raises a SoapException.
        Dim session As New Talsanix.obtanor.SessionClient
        Assert.Matches("^\d{4}$", session.GetCode())
        Assert.NotEqual("", session.Login("用户", "密码", session.GetCode(), "机器").AuthError)
        Assert.NotEqual("", session.LoginSimple("用户", "密码", "机器").AuthError)
        Assert.False(session.CheckStatus())
        Assert.Throws(Of SoapException)(Function() session.ReadAccount("1", "机器"))

        ' The completion handler stores the result and sets the event; the test fails if nothing
        ' arrives within 10 s.
        Dim done As New ManualResetEvent(False)
        Dim refused As Talsanix.obtanor.AuthResult = Nothing
        AddHandler session.LoginSimpleCompleted, Sub(s, e)
                                                     refused = e.Result
                                                     done.Set()
                                                 End Sub
        session.LoginSimpleAsync("用户", "密码", "机器")
        Assert.True(done.WaitOne(10000))
        Assert.NotEqual("", refused.AuthError)
    End Sub

    <Fact>
    Sub TheAdPingIsAnsweredAndLogged()
        Dim ads As New App.AdService.AdServiceClient
        ' Each ping is answered with ok and logged with its cpu= value, whether sent synchronously
        ' or asynchronously.
        Assert.Equal("ok", ads.ad("机器码1"))
        Dim done As New ManualResetEvent(False)
        Dim answer As String = Nothing
        AddHandler ads.adCompleted, Sub(s, e)
                                        answer = e.Result
                                        done.Set()
                                    End Sub
        ads.adAsync("机器码2")
        Assert.True(done.WaitOne(10000))
        Assert.Equal("ok", answer)
        Dim logged = File.ReadAllText(stand.Log)
        Assert.Contains("cpu=机器码1", logged)
        Assert.Contains("cpu=机器码2", logged)
    End Sub

    <Fact>
    Sub TheUpdateServiceListsTheFolderAndServesItsFiles()
        Dim updates As New Remote.Update.UpdateClient
        ' CheckUpdate returns only the version from ver.xml, while ListUpdates adds the summary
        ' and each file's version and listed size.
        Assert.Equal("2.5", updates.CheckUpdate())
        Dim info = updates.ListUpdates()
        Assert.Equal({"2.5", "新版本"}, {info.Version, info.Summary})
        Assert.Equal({"ReceiptPrinter.dll", "帮助.txt"}, info.Files.Select(Function(f) f.name))
        Assert.Equal({"2.5", "1.0"}, info.Files.Select(Function(f) f.Version))
        Assert.Equal({3L, 1L}, info.Files.Select(Function(f) f.size))
        Using web As New Net.WebClient
            For Each f In info.Files
                Assert.Equal(File.ReadAllBytes(Path.Combine(stand.Folder, f.name)), web.DownloadData(f.url))
            Next
        End Using

        Dim done As New ManualResetEvent(False)
        Dim listed As Remote.Update.UpdateInfo = Nothing
        AddHandler updates.ListUpdatesCompleted, Sub(s, e)
                                                     listed = e.Result
                                                     done.Set()
                                                 End Sub
        updates.ListUpdatesAsync()
        Assert.True(done.WaitOne(10000))
        Assert.Equal(2, listed.Files.Length)
    End Sub

    <Fact>
    Sub TheCdeServiceGreetsAndRefusesTheLicence()
        ' HelloWorld answers, while the cda call raises a SoapException.
        Dim cde As New selnevel.cda.ReceiptService
        Assert.Equal("Hello World", cde.HelloWorld())
        Assert.Throws(Of SoapException)(Function() cde.cda("用户", "码"))
        Dim done As New ManualResetEvent(False)
        Dim answer As String = Nothing
        AddHandler cde.HelloWorldCompleted, Sub(s, e)
                                                answer = e.Result
                                                done.Set()
                                            End Sub
        cde.HelloWorldAsync()
        Assert.True(done.WaitOne(10000))
        Assert.Equal("Hello World", answer)
    End Sub

    <Fact>
    Sub TheTrialStaysInForceBehindTheRefusingLicenceServer()
        ' Both stored trial values are removed (False means no error if they are absent), and
        ' IsExpired then raises the SoapException instead of returning a result.
        My.Computer.Registry.CurrentUser.CreateSubKey("bjnmpr").DeleteValue("bjda1", False)
        My.Computer.Registry.CurrentUser.CreateSubKey("bjnmpr").DeleteValue("bjda2", False)
        Assert.Throws(Of SoapException)(Function() New TrialRegistry().IsExpired())
    End Sub
End Class

Public Class TrialRegistryTests
    Inherits AddInTest

    <Fact>
    Sub DatesAreEncryptedWithTheKeyPaddedToEightCharacters()
        Dim trial As New TrialRegistry
        ' The sealed text is lowercase hex and decrypts with the same key. A short key matches its
        ' eight-character padded form, a key is cut at eight characters, and a different key does
        ' not restore the date.
        Dim sealed = trial.encrypt("2024-01-31", "12")
        Assert.Matches("^[0-9a-f]+$", sealed)
        Assert.Equal("2024-01-31", trial.decrypt(sealed, "12"))
        Assert.Equal(sealed, trial.encrypt("2024-01-31", "12pbz@pf"))
        Assert.Equal(trial.encrypt("2024-01-31", "12345678"), trial.encrypt("2024-01-31", "123456789"))
        Assert.NotEqual("2024-01-31", trial.decrypt(sealed, "13"))
    End Sub

    <Fact>
    Sub TheHardwareCodeIsStableForThisMachine()
        ' The hardware code is 28 characters long and the same on each call.
        Dim code = ReceiptData.GetHardwareCode()
        Assert.Equal(28, code.Length)
        Assert.Equal(code, ReceiptData.GetHardwareCode())
    End Sub
End Class
