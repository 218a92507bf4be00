Imports System.IO
Imports System.Net

''' <summary>The rules and checks that the jobs rest on.</summary>
Public Class CheckTests
    Inherits FormTest

    <Fact>
    Public Sub CommandFraming()
        MainForm = New FormMain()

        Assert.Equal("@01CS51*", MainForm.appendFCS("01", "CS"))
        Assert.Equal("@01B03*", MainForm.appendFCS("01", "B"))
    End Sub

    <Fact>
    Public Sub ButtonsRefuseBeforeAConnection()
        Start("127.0.0.21", "SVR")

        For Each button In {MainForm.setIDbtn, MainForm.setIPbtn, MainForm.SendFileBtn}
            Press(button)
            Assert.StartsWith("IP address offline; must establish connection first.", Messages.Single())
        Next
        Assert.Equal(1, StandIn.Printed.Count) 'its own start line alone
    End Sub

    <Fact>
    Public Sub ConnectRefusesAnAddressOfThisPC()
        Start(Dns.GetHostByName(Dns.GetHostName()).AddressList(0).ToString(), "SVR")

        Press(MainForm.Connect)

        Assert.Equal("Host PC has claimed this IP address", Messages.Single())
        Assert.Equal(1, StandIn.Printed.Count)
    End Sub

    <Fact>
    Public Sub ConnectRefusesADeviceThatIsNotAModule()
        Start("127.0.0.22")
        Using device As New HttpListener()
            device.Prefixes.Add("http://127.0.0.22:9080/")
            device.Start()
            device.BeginGetContext(
                Sub(result)
                    Dim response = device.EndGetContext(result).Response
                    Dim body = Text.Encoding.ASCII.GetBytes("ERROR")
                    response.OutputStream.Write(body, 0, body.Length)
                    response.Close()
                End Sub, Nothing)

            Press(MainForm.Connect)
        End Using

        Assert.Equal("ACS/Supervisor not detected", Messages.Single())
        Assert.False(MainForm.Timer3.Enabled)

        Press(MainForm.Connect) 'nothing answers on port 9080 now
        Assert.Equal("ACS/Supervisor not detected", Messages.Single())
        Assert.Equal(Cursors.Default, MainForm.Cursor)
    End Sub

    <Fact>
    Public Sub SendRefusesAMissingOrWrongFile()
        Connect("127.0.0.23", "SVR")
        Press(MainForm.SendFileBtn)
        Assert.Equal("File Does Not Exist!", Messages.Single())

        Dim path = System.IO.Path.GetTempFileName()
        File.WriteAllLines(path, {"01:0000", "TL5 Compiled Code"})
        MainForm.FileName.Text = path
        Press(MainForm.SendFileBtn)

        Assert.Equal("Wrong file type! Expecting .CO5", Messages.Single())
        Assert.DoesNotContain(StandIn.Printed, Function(line) line.StartsWith("upload"))

        File.WriteAllLines(path, {"TL5 Compiled Code", "01:0000", "99:1234", "06:FFFF"})
        Press(MainForm.SendFileBtn)
        Pump(300)
        Assert.Equal("File format error", Messages.Single())
        Assert.Equal({"@01CZ000058*"}, StandIn.UploadLines)
        Assert.Equal(1, StandIn.OpenConnections)

        StandIn.Stop() 'the upload port refuses before a poll finds the module gone
        Press(MainForm.SendFileBtn)
        File.Delete(path)
        Assert.Equal("Connection to 127.0.0.23 failed", Messages.Single())
    End Sub

    <Fact>
    Public Sub FailingPollsTurnTheStatusOffline()
        Connect("127.0.0.24", "SVR")
        Assert.Equal("Online", MainForm.OnlineStatus.Text)

        StandIn.Stop()
        Pump(3000)

        Assert.Equal("Offline", MainForm.OnlineStatus.Text)
        Assert.Equal(Color.Red, MainForm.OnlineStatus.BackColor)
    End Sub
End Class
