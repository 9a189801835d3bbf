''' <summary>
''' The map's properties: type, file and dates shown, version, model and comment (the texts written
''' to the controller) editable.
''' </summary>
Public Class PropertyForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MaxLength only limits what the user types.
    ''' </summary>
    Friend WithEvents VersionTextBox As New TextBox With {.MaxLength = 32}
    Friend WithEvents ModelTextBox As New TextBox With {.MaxLength = 32}
    Friend WithEvents CommentTextBox As New TextBox With {.MaxLength = 256, .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Friend WithEvents OK_Button As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Friend WithEvents Cancel_Button As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' These properties read the text boxes directly, so they must be read before the dialog is
    ''' disposed, as EditProperties does.
    ''' </summary>
    Public ReadOnly Property version As String
        Get
            Return VersionTextBox.Text
        End Get
    End Property
    Public ReadOnly Property model As String
        Get
            Return ModelTextBox.Text
        End Get
    End Property
    Public ReadOnly Property comment As String
        Get
            Return CommentTextBox.Text
        End Get
    End Property

    Public Sub New(ByVal typestring As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String)
        Text = "Property"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 300)
        Dim captions() As String = {"Type", "File", "Write date", "Save date", "Version", "Model", "Comment"}
        ' Only the first four captions get a value label; the last three get the text boxes placed
        ' below, and the i < 4 test keeps the index inside values.
        Dim values() As String = {typestring, fullpathname, writedate, savedate}
        For i As Integer = 0 To 6
            ' The rows are 28 pixels apart: i = 4, 5 and 6 put their captions at y 125, 153 and
            ' 181, beside the text boxes at 122, 150 and 178.
            Controls.Add(New Label With {.Text = captions(i), .Location = New Point(10, 13 + i * 28), .AutoSize = True})
            ' AutoEllipsis cuts a text wider than 310 pixels, such as a long path, with an
            ' ellipsis.
            If i < 4 Then Controls.Add(New Label With {.Text = values(i), .Location = New Point(100, 13 + i * 28), .Size = New Size(310, 20), .AutoEllipsis = True})
        Next
        VersionTextBox.SetBounds(100, 122, 310, 22)
        ModelTextBox.SetBounds(100, 150, 310, 22)
        CommentTextBox.SetBounds(100, 178, 310, 74)
        VersionTextBox.Text = version
        ModelTextBox.Text = model
        CommentTextBox.Text = comment
        OK_Button.SetBounds(250, 264, 75, 26)
        Cancel_Button.SetBounds(335, 264, 75, 26)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {VersionTextBox, ModelTextBox, CommentTextBox, OK_Button, Cancel_Button})
    End Sub

    ''' <summary>Shows a map editor's type, file, dates, version, model and comment.</summary>
    Public Shared Sub ShowInfo(ByVal editor As Object)
        ' editor is an Object, so its members are found at run time; any object with these seven
        ' members, such as a TableForm, works.
        MessageBox.Show("Type: " & editor.typestring & vbLf & "File: " & editor.fullpathname & vbLf & "Write date: " & editor.writedate & vbLf & "Save date: " & editor.savedate & vbLf &
                        "Version: " & editor.version & vbLf & "Model: " & editor.model & vbLf & "Comment: " & editor.comment, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Lets the user edit a map editor's version, model and comment (the fields written to the
    ''' controller). True when one of them changed; the editor then has unsaved changes.
    ''' </summary>
    Public Shared Function EditProperties(ByVal editor As Object) As Boolean
        Dim changed As Boolean = False
        Dim dlg As New PropertyForm(editor.typestring, editor.fullpathname, editor.writedate, editor.savedate, editor.version, editor.model, editor.comment)
        If dlg.ShowDialog() = DialogResult.OK Then
            ' Or evaluates all three comparisons. An OK with nothing changed returns False and
            ' leaves saveFlag as it was.
            If dlg.version <> editor.version Or dlg.model <> editor.model Or dlg.comment <> editor.comment Then
                editor.version = dlg.version
                editor.model = dlg.model
                editor.comment = dlg.comment
                ' Nothing here calls formTitleSet, which is what puts " *" in the editor's title.
                editor.saveFlag = False
                changed = True
            End If
        End If
        ' The dialog is disposed only after its properties have been read.
        dlg.Dispose()
        Return changed
    End Function
End Class
