' Compares form data or passed-in values against what readdata loads back from the connected
' device, and reports the outcome in a message box. The same partial class also holds menu
' handlers that read every map's header text into shared arrays and open modal setting dialogs.
' Both verify functions first make sure a connection exists, pick MAP_BANK or MAP_BANK_1, call
' readdata, then decode the signed table at offset 384 and the fixed-size text fields from offset
' 512 onward. ConnectToolStripMenuItem.Checked is the connection flag for every entry point, so
' each one tests it again after trying to connect.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Header text per map, indexed (map index, column 0 or 1) and filled by the map confirm
    ''' handler; each array must already be sized to at least MAP_BANK.Count rows and two columns,
    ''' or the assignments there fail.
    ''' </summary>
    Public confirm_version(,) As String
    Public confirm_model(,) As String
    Public confirm_writedate(,) As String
    Public confirm_datatypestr(,) As String
    Public confirm_filename(,) As String
    Public confirm_comment(,) As String

    ''' <summary>
    ''' Returns False only when no connection can be made, a read fails or the map selection dialog
    ''' is cancelled; mismatches still return True once their message box has been shown.
    ''' </summary>
    Public Function VerifyTempData(ByVal childFrm As TempForm, ByVal writeafterverify As Boolean) As Boolean
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then Return False
        End If

        ' When the type has a second bank and this is a plain verify, the setting bank decides
        ' which bank to check; after a write, childFrm.writedmap keeps its current value.
        If MAP_BANK_1(childFrm.dataType) <> 0 Then
            If writeafterverify = False Then
                If readdata(My.Resources.title_setting_read, SETTING_BANK) = False Then Return False
                ' Bit 0 of the big-endian word at offsets 16 and 17 enables the choice; for
                ' example bytes 0 and 1 give flag 1, so the user is asked which map to verify.
                Dim flag As Integer = readTemp(16) * 256 + readTemp(17)
                If (flag And 1) <> 0 Then
                    Dim mfrm As New MapSelectForm()
                    mfrm.mapname = MAP_NAME(childFrm.dataType)
                    mfrm.check = childFrm.writedmap
                    If mfrm.ShowDialog = DialogResult.OK Then
                        childFrm.writedmap = mfrm.result
                    Else
                        ' Cancelling ends the verify with False before any map data is read.
                        mfrm.Dispose()
                        Return False
                    End If
                    mfrm.Dispose()
                Else
                    childFrm.writedmap = 0
                End If
            End If
        Else
            ' With no second bank the selector is forced to 0, so the check below reads MAP_BANK.
            childFrm.writedmap = 0
        End If


        Dim mapnum As Integer = MAP_BANK(childFrm.dataType)
        ' Only writedmap = 1 switches to the second bank, and only when one exists; any other
        ' value reads MAP_BANK.
        If MAP_BANK_1(childFrm.dataType) <> 0 And childFrm.writedmap = 1 Then
            mapnum = MAP_BANK_1(childFrm.dataType)
        End If

        ' The checks below read readTemp and ByteToString at fixed offsets, which only makes sense
        ' once this read has succeeded.
        If readdata(My.Resources.title_data_verify, mapnum) = False Then Return False

        ' err_sub collects table mismatches, which are reported as an error, err_sub1 collects
        ' header text mismatches, reported as a warning, and err_nothing lists the fields that
        ' matched.
        Dim err_sub As String = ""
        Dim err_sub1 As String = ""
        Dim err_nothing As String = ""
        If SUBFORM2_FLAG(childFrm.dataType) = True Then
            Dim i As Integer
            For i = 0 To SUBFORM2_COLUM(childFrm.dataType) - 1
                ' Each table point is a big-endian 16-bit two's-complement value; bytes 255 and
                ' 156 give 65436, which becomes -100, and with SUBFORM2_POINTADJUST 10 the
                ' compared value is -10.
                Dim a As Decimal = readTemp(i * 2 + 384) * 256 + readTemp(i * 2 + 384 + 1)
                If a >= 32768 Then a -= 65536
                a /= SUBFORM2_POINTADJUST(childFrm.dataType)
                Dim b As Decimal = childFrm.subdata2(i)
                If b <> a Then
                    ' The reported POINT is an axis value, not the array index. For example, with
                    ' i = 3, resolution 10 and XMIN -20, it shows 10.
                    err_sub &= vbLf & SUBFORM2_TITLE(childFrm.dataType) & ": POINT=" & (i * SUBFORM2_RESOLUTION(childFrm.dataType) + SUBFORM2_XMIN(childFrm.dataType)) & " Data=" & b & " Read=" & a
                    ' Only the first differing point is reported; the rest of the table is not
                    ' checked.
                    Exit For
                End If
            Next
            If err_sub = "" Then err_nothing = SUBFORM2_TITLE(childFrm.dataType) & ": OK"
        End If

        Dim rd0 As String = ByteToString(512, 32)
        ' Header fields are padded on the right with nulls or spaces, so those are trimmed before
        ' comparing with the form's value.
        Dim rd As String = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If childFrm.version <> rd Then
            err_sub1 &= vbLf & "Version: Data=" & childFrm.version & " Read=" & rd
        Else
            err_nothing &= vbLf & "Version: OK"
        End If

        rd0 = ByteToString(544, 32)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If childFrm.model <> rd Then
            err_sub1 &= vbLf & "Model: Data=" & childFrm.model & " Read=" & rd
        Else
            err_nothing &= vbLf & "Model: OK"
        End If

        rd0 = ByteToString(576, 32)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If childFrm.writedate <> rd Then
            err_sub1 &= vbLf & "Write Date: Data=" & childFrm.writedate & " Read=" & rd
        Else
            err_nothing &= vbLf & "Write Date: OK"
        End If

        rd0 = ByteToString(608, 32)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If DATATYPE_CONST(childFrm.dataType) <> rd Then
            err_sub1 &= vbLf & "Data type: Data=" & DATATYPE_CONST(childFrm.dataType) & " Read=" & rd
        Else
            err_nothing &= vbLf & "Data type: OK"
        End If

        ' File name and comment take 128 and 256 bytes, so the header block runs from offset 512
        ' up to 1023.
        rd0 = ByteToString(640, 128)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If childFrm.filename <> rd Then
            err_sub1 &= vbLf & "File Name: Data=" & childFrm.filename & " Read=" & rd
        Else
            err_nothing &= vbLf & "File Name: OK"
        End If

        rd0 = ByteToString(768, 256)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If childFrm.comment <> rd Then
            err_sub1 &= vbLf & "Comment: Data=" & childFrm.comment & " Read=" & rd
        Else
            err_nothing &= vbLf & "Comment: OK"
        End If

        ' Any table mismatch makes the message an error even when header fields also differ;
        ' header-only differences give a warning, and the success text depends on whether this
        ' call followed a write.
        If err_sub <> "" And err_sub1 <> "" Then
            MessageBox.Show(err_nothing & vbLf & vbLf & My.Resources.data_verify_error & err_sub & err_sub1, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf err_sub <> "" Then
            MessageBox.Show(err_nothing & vbLf & vbLf & My.Resources.data_verify_error & err_sub, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf err_sub1 <> "" Then
            MessageBox.Show(err_nothing & vbLf & vbLf & My.Resources.data_verify_warn & err_sub1, My.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            If writeafterverify = True Then
                MessageBox.Show(My.Resources.data_write_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(My.Resources.data_verify_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same check as VerifyTempData, but with the values passed in and the bank chosen by map with
    ''' no setting-bank prompt; batch skips the write date comparison and the success message, while
    ''' mismatch messages still appear.
    ''' </summary>
    Public Function tempForm_Verify(ByVal subdata2 As System.Array, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String, ByVal map As Integer, Optional ByVal writeafterverify As Boolean = False, Optional ByVal batch As Boolean = False) As Boolean
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then Return False
        End If

        Dim mapnum As Integer = MAP_BANK(datatype)
        ' map = 1 selects the second bank only when the type has one.
        If MAP_BANK_1(datatype) <> 0 And map = 1 Then
            mapnum = MAP_BANK_1(datatype)
        End If

        If readdata(MAP_NAME(datatype) & My.Resources.title_data_verify, mapnum) = False Then Return False

        Dim err_sub As String = ""
        Dim err_sub1 As String = ""
        Dim err_nothing As String = ""
        If SUBFORM2_FLAG(datatype) = True Then
            Dim i As Integer
            For i = 0 To SUBFORM2_COLUM(datatype) - 1
                Dim a As Decimal = readTemp(i * 2 + 384) * 256 + readTemp(i * 2 + 384 + 1)
                If a >= 32768 Then a -= 65536
                a /= SUBFORM2_POINTADJUST(datatype)
                ' subdata2 is an untyped System.Array, so each element is converted to Decimal at
                ' run time and must hold a numeric value.
                Dim b As Decimal = subdata2(i)
                If b <> a Then
                    err_sub &= vbLf & SUBFORM2_TITLE(datatype) & ": POINT=" & (i * SUBFORM2_RESOLUTION(datatype) + SUBFORM2_XMIN(datatype)) & " Data=" & b & " Read=" & a
                    Exit For
                End If
            Next
            If err_sub = "" Then err_nothing = SUBFORM2_TITLE(datatype) & ": OK"
        End If

        Dim rd0 As String = ByteToString(512, 32)
        Dim rd As String = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If version <> rd Then
            err_sub1 &= vbLf & "Version: Data=" & version & " Read=" & rd
        Else
            err_nothing &= vbLf & "Version: OK"
        End If

        rd0 = ByteToString(544, 32)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If model <> rd Then
            err_sub1 &= vbLf & "Model: Data=" & model & " Read=" & rd
        Else
            err_nothing &= vbLf & "Model: OK"
        End If

        rd0 = ByteToString(576, 32)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        ' In batch mode a differing write date is listed as OK.
        If writedate <> rd And batch = False Then
            err_sub1 &= vbLf & "Write Date: Data=" & writedate & " Read=" & rd
        Else
            err_nothing &= vbLf & "Write Date: OK"
        End If

        rd0 = ByteToString(608, 32)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If DATATYPE_CONST(datatype) <> rd Then
            err_sub1 &= vbLf & "Data type: Data=" & DATATYPE_CONST(datatype) & " Read=" & rd
        Else
            err_nothing &= vbLf & "Data type: OK"
        End If

        rd0 = ByteToString(640, 128)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If filename <> rd Then
            err_sub1 &= vbLf & "File Name: Data=" & filename & " Read=" & rd
        Else
            err_nothing &= vbLf & "File Name: OK"
        End If

        rd0 = ByteToString(768, 256)
        rd = rd0.TrimEnd(Chr(0), CType(" ", Char))
        If comment <> rd Then
            err_sub1 &= vbLf & "Comment: Data=" & comment & " Read=" & rd
        Else
            err_nothing &= vbLf & "Comment: OK"
        End If

        ' Each message starts with MAP_NAME so it names the map it reports on.
        If err_sub <> "" And err_sub1 <> "" Then
            MessageBox.Show(MAP_NAME(datatype) & vbLf & err_nothing & vbLf & vbLf & My.Resources.data_verify_error & err_sub & err_sub1, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf err_sub <> "" Then
            MessageBox.Show(MAP_NAME(datatype) & vbLf & err_nothing & vbLf & vbLf & My.Resources.data_verify_error & err_sub, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf err_sub1 <> "" Then
            MessageBox.Show(MAP_NAME(datatype) & vbLf & err_nothing & vbLf & vbLf & My.Resources.data_verify_warn & err_sub1, My.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            If batch = False Then
                If writeafterverify = True Then
                    MessageBox.Show(My.Resources.data_write_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(My.Resources.data_verify_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the header block of every map bank, plus the pump banks for index 0, into the confirm
    ''' arrays, then shows MapConfirmForm.
    ''' </summary>
    Private Sub MapConfirmToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MapConfirmToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then
            ConnectToolStripMenuItem_Click(sender, e)
            If ConnectToolStripMenuItem.Checked = False Then Exit Sub
        End If

        For i As Integer = 0 To MAP_BANK.Count - 1
            Dim base As Integer = 512
            Dim num2, times As Integer
            ' times is the last column index: 1 when a second bank exists, else 0; index 0 always
            ' reads two columns because it uses PUMP_BANK and PUMP_BANK1.
            If MAP_BANK_1(i) = 0 Then times = 0 Else times = 1
            If i = 0 Then times = 1
            For k As Integer = 0 To times
                If k = 0 Then
                    If i = 0 Then
                        num2 = PUMP_BANK
                    Else
                        num2 = MAP_BANK(i)
                        ' For types flagged in MAP_HAS2BANK the bank number passed to readdata is
                        ' raised by 1024; for example MAP_BANK 5 becomes 1029.
                        If MAP_HAS2BANK(i) = True Then num2 += 1024
                    End If
                Else
                    If i = 0 Then
                        num2 = PUMP_BANK1
                    Else
                        num2 = MAP_BANK_1(i)
                        If MAP_HAS2BANK(i) = True Then num2 += 1024
                    End If
                End If
                ' A failed read exits with the arrays partly filled and skips the dialog.
                If readdata(My.Resources.title_data_read, num2) = False Then Exit Sub
                ' Same layout as the verify offsets (base 512 plus 0, 32, 64, 96, 128 and 256),
                ' but nulls are trimmed from both ends and then trailing whitespace is removed.
                confirm_version(i, k) = ByteToString(base + 0, 32).Trim(Chr(0)).TrimEnd()
                confirm_model(i, k) = ByteToString(base + 32, 32).Trim(Chr(0)).TrimEnd()
                confirm_writedate(i, k) = ByteToString(base + 64, 32).Trim(Chr(0)).TrimEnd()
                confirm_datatypestr(i, k) = ByteToString(base + 96, 32).Trim(Chr(0)).TrimEnd()
                confirm_filename(i, k) = ByteToString(base + 128, 128).Trim(Chr(0)).TrimEnd()
                confirm_comment(i, k) = ByteToString(base + 256, 256).Trim(Chr(0)).TrimEnd()
            Next
        Next

        ' For maps without a second bank, column 1 is never written here and keeps whatever it
        ' held before.
        Dim mfrm As New MapConfirmForm
        mfrm.ShowDialog()
        mfrm.Dispose()
        Exit Sub
    End Sub

    ''' <summary>
    ''' The TPS setting and rev limit handlers only make sure a connection exists, open their dialog
    ''' modally and dispose it once it closes.
    ''' </summary>
    Private Sub TPSSettingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TPSSettingToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then
            ConnectToolStripMenuItem_Click(sender, e)
            If ConnectToolStripMenuItem.Checked = False Then Exit Sub
        End If

        Dim mfrm As New TpsSettingForm
        mfrm.ShowDialog()
        mfrm.Dispose()
        Exit Sub
    End Sub

    Private Sub RevLimitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RevLimitToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then
            ConnectToolStripMenuItem_Click(sender, e)
            If ConnectToolStripMenuItem.Checked = False Then Exit Sub
        End If

        Dim mfrm As New RevLimitForm
        mfrm.ShowDialog()
        mfrm.Dispose()
        Exit Sub
    End Sub


End Class
