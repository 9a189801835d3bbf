Imports System.Reflection

''' <summary>
''' What every test shares: the program's main window as the program starts it, the controller
''' stand-in behind it, and a way to answer the modal windows an action opens.
''' </summary>
Public Module TestSupport
    ''' <summary>The default instance Form1, shown and loaded as at the program's start.</summary>
    Public Function App() As Form1
        Dim f As Form1 = SemiFull_DATA_Editer_MONKEY125_JB02_PRO.My.MyProject.Forms.Form1
        If Not f.Visible Then f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Runs action. Each modal window that opens meanwhile is handed to answer, which may fill
    ''' it in and returns the DialogResult that closes it. Returns the texts (caption and
    ''' message) of the windows seen, in order. A window answer leaves open is cancelled.
    ''' </summary>
    Public Function Answering(ByVal action As Action, Optional ByVal answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 30}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.Modal AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None Then
                        seen.Add(f.Text & ": " & MessageText(f))
                        Dim result As DialogResult = If(answer Is Nothing, DialogResult.OK, answer(f))
                        f.DialogResult = If(result = DialogResult.None, DialogResult.Cancel, result)
                    End If
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>The message of a message box (Mono draws it, so it is read from the form).</summary>
    Private Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If field Is Nothing Then Return ""
        Return CStr(field.GetValue(f))
    End Function

    ''' <summary>Connects App() to a fresh port of the controller stand-in through ConnectForm.</summary>
    Public Function ConnectTo(ByVal port As String) As ControllerStandIn
        Dim f As Form1 = App()
        If f.ConnectToolStripMenuItem.Checked Then f.Disconnect()
        Answering(Sub() f.Connect(),
                  Function(w)
                      If TypeOf w Is ConnectForm Then DirectCast(w, ConnectForm).portName = port : DirectCast(w, ConnectForm).socket = 1
                      Return DialogResult.OK
                  End Function)
        Return ControllerStandIn.ForPort(port)
    End Function
End Module
