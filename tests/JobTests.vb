Imports System.IO

''' <summary>One test for each job of shared/JOBS.md, run as a user runs it.</summary>
Public Class JobTests
    Inherits FormTest

    <Fact>
    Public Sub StartConnectAndLiveStatus()
        Start("127.0.0.11", "SVR")
        StandIn.Node = 26
        Press(MainForm.Connect)
        Pump(1500)

        Assert.Equal("ACS/Supervisor Network Config Tool - Version 1.06", MainForm.Text)
        Assert.Empty(Messages)
        Assert.Equal("Online", MainForm.OnlineStatus.Text)
        Assert.Equal(Color.LimeGreen, MainForm.OnlineStatus.BackColor)
        Assert.Equal("Supervisor Module Connected", MainForm.ModuleType.Text)
        Assert.Equal("26", MainForm.NodeVal.Text)
        Assert.Equal(502, CurrentPumpData.Port)
        Assert.Equal(127, CurrentPumpData.Gateway3)
        Assert.Equal(DateTime.Now.Hour, CurrentPumpData.Hour)
    End Sub

    <Fact>
    Public Sub SetNodeId()
        Connect("127.0.0.12", "SVR")
        MainForm.NewNodeVal.Value = 200

        Press(MainForm.setIDbtn)

        Assert.Equal(200, StandIn.Node)
        Assert.StartsWith("Set Device ID Successful, ", Messages.Single())
    End Sub

    <Fact>
    Public Sub SetIpAddressOfSupervisor()
        Connect("127.0.0.13", "SVR")
        Dim portMaskGateway = Enumerable.Range(&HE, 9).Select(Function(register) StandIn.Registers(register)).ToList()
        Type("10.1.20.200", MainForm.NewIPbyte3, MainForm.NewIPbyte2, MainForm.NewIPbyte1, MainForm.NewIPbyte0)

        Press(MainForm.setIPbtn)

        Assert.Equal({10, 1, 20, 200}, Enumerable.Range(&HA, 4).Select(Function(register) StandIn.Registers(register)))
        Assert.Equal(portMaskGateway, Enumerable.Range(&HE, 9).Select(Function(register) StandIn.Registers(register)))
        Assert.Equal(1, StandIn.Registers(&H32))
        Assert.Equal("Set IP Address Successful", Messages.Single())
    End Sub

    <Fact>
    Public Sub AcsStaysOnlineAndSetsItsIpAddress()
        Connect("127.0.0.17", "ACS")
        Pump(1500)
        Assert.Equal("Online", MainForm.OnlineStatus.Text)
        Assert.Equal("ACS Module Connected", MainForm.ModuleType.Text)
        Assert.True(CurrentPumpData.PumpDataValid)
        Assert.Equal(502, CurrentPumpData.Port)
        Type("10.1.20.200", MainForm.NewIPbyte3, MainForm.NewIPbyte2, MainForm.NewIPbyte1, MainForm.NewIPbyte0)

        Press(MainForm.setIPbtn)

        Assert.Equal({10, 1, 20, 200}, Enumerable.Range(&H33F, 4).Select(Function(register) StandIn.Registers(register)))
        Assert.StartsWith("Set IP Address Successful, ", Messages.Single())
    End Sub

    <Fact>
    Public Sub ChooseProgramFile()
        Start("127.0.0.14")
        Dim path = System.IO.Path.GetTempFileName()

        Press(MainForm.FileUploadBtn,
              Sub(dialog)
                  dialog.ActiveControl.Text = path
                  dialog.AcceptButton.PerformClick()
              End Sub)

        Assert.Equal(path, MainForm.FileName.Text)
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub SendProgramFile()
        Connect("127.0.0.15", "SVR")
        Dim path = System.IO.Path.GetTempFileName()
        File.WriteAllLines(path, {"TL5 Compiled Code", "FIRMWARE 1.0", "01:0000", "03:1234ABCD", "06:FFFF", "CHECKSUM 12"})
        MainForm.FileName.Text = path

        Press(MainForm.SendFileBtn)

        Assert.Equal({"@01CZ000058*", "@01Wm1234ABCD7B*", "@01WFFFFF50*", "@01CS51*", "Quit"}, StandIn.UploadLines)
        Assert.Equal("File upload successful!. Power cycle ACS module to take effect!", Messages.Single())
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub CloseEndsTheConnections()
        Connect("127.0.0.16", "SVR")
        Assert.Equal(1, StandIn.OpenConnections)

        MainForm.Close()
        Pump(500)

        Assert.Equal(0, StandIn.OpenConnections)
    End Sub
End Class
