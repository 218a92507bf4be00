Imports System.Reflection
Imports System.Threading

'Windows Forms under Mono is not thread-safe: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A test's FormMain, shown as the program shows it, and the module stand-in at a loopback address
''' typed into the IP fields. Both are closed after the test.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected MainForm As FormMain
    Protected StandIn As ModuleStandIn
    ''' <summary>The texts of the message boxes that the last Press closed.</summary>
    Protected ReadOnly Messages As New List(Of String)

    ''' <summary>A new program's form, aimed at the address; a stand-in listens there if moduleType is given.</summary>
    Protected Sub Start(address As String, Optional moduleType As String = Nothing)
        If moduleType IsNot Nothing Then
            StandIn = New ModuleStandIn(moduleType, address)
            StandIn.Start()
        End If
        CurrentPumpData = Nothing
        MainForm = New FormMain()
        MainForm.Show()
        Type(address, MainForm.IPbyte3, MainForm.IPbyte2, MainForm.IPbyte1, MainForm.IPbyte0)
        Pump(100)
    End Sub

    ''' <summary>Types an address's octets into four fields, first octet first.</summary>
    Protected Shared Sub Type(address As String, ParamArray fields As NumericUpDown())
        Dim octets = address.Split("."c)
        For i = 0 To 3
            fields(i).Value = octets(i)
        Next
    End Sub

    ''' <summary>Starts a stand-in, presses Connect and lets Timer3 poll it.</summary>
    Protected Sub Connect(address As String, moduleType As String)
        Start(address, moduleType)
        Press(MainForm.Connect)
        Pump(1500)
    End Sub

    Protected Sub Pump(milliseconds As Integer)
        Dim watch = Stopwatch.StartNew()
        Do While watch.ElapsedMilliseconds < milliseconds
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Presses the button and closes each message box it opens, keeping its text; any other window
    ''' it opens (a file dialog) is handed to answer.
    ''' </summary>
    Protected Sub Press(button As Button, Optional answer As Action(Of Form) = Nothing)
        Messages.Clear()
        Using closer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler closer.Tick,
                Sub()
                    For Each open In Application.OpenForms.Cast(Of Form)().ToList()
                        If open Is MainForm OrElse Not open.Visible Then Continue For
                        Dim text = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text Is Nothing Then
                            answer(open)
                        Else
                            Messages.Add(text.GetValue(open))
                            open.Close()
                        End If
                    Next
                End Sub
            closer.Start()
            button.PerformClick()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainForm?.Close()
        MainForm?.Dispose()
        StandIn?.Stop()
    End Sub
End Class
