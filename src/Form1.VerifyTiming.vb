' Verifies a timing map held on the controller by reading it back and comparing it with the data
' the program holds. Both functions connect on demand and call readdata to load one bank into the
' shared readTemp buffer. They then decode that buffer: big-endian 16-bit map words from byte 0,
' two cam angles at bytes 64 to 67, and fixed-width text fields from byte 512 onward. Map and cam
' mismatches collect in an error list and text mismatches in a warning list, and one message box
' sums up the result. VerifyTimingData takes its expected values from an open TimingForm and may
' ask which of two banks to check, while timingForm_Verify takes them as arguments and can run
' quietly in batch.
Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.ServiceModel.Syndication
Imports Microsoft.VisualBasic.Logging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Returns False only when no connection can be made, a read fails, or the user cancels bank
    ''' selection. Any comparison outcome, even one with errors, returns True after the message box.
    ''' </summary>
    Public Function VerifyTimingData(ByVal childFrm As TimingForm, ByVal writeafterverify As Boolean) As Boolean

        ' Connect is expected to set the menu item's checked state on success, so the item is
        ' tested again after the call. If it is still unchecked, the connection failed and nothing
        ' is read.
        If Not ConnectToolStripMenuItem.Checked Then
            Connect()
            If Not ConnectToolStripMenuItem.Checked Then
                Return False
            End If
        End If

        Dim read As Integer
        Dim camdegree As Decimal

        Dim message As String = ""
        Dim errortxt As String = ""
        Dim warningtxt As String = ""

        Dim value1 As Object
        Dim value2 As Decimal
        Dim count As Integer

        Dim readString As String
        Dim bankvalue As Integer
        ' A nonzero MAP_BANK_1 means this data type has a second bank. When verifying right after
        ' a write, writedmap already names the bank just written, so the settings read and the
        ' prompt are skipped.
        If Appsetting.MAP_BANK_1(childFrm.dataType) <> 0 Then
            If Not writeafterverify Then

                If readdata(My.Resources.Resources.title_setting_read, New Integer() {Appsetting.SETTING_BANK}) = False Then
                    Return False
                End If
                ' The settings word comes from bytes 16 and 17, big-endian. If bit 0 is set, the
                ' second map is in use and the user must pick which bank to verify; for example,
                ' bytes 0x00,0x01 give 1 and open the dialog.
                read = readTemp(16) * 256 + readTemp(17)
                If (read And 1) <> 0 Then

                    Dim mapselectfrm As MapSelectForm = New MapSelectForm
                    mapselectfrm.mapname = Appsetting.MAP_NAME(childFrm.dataType)
                    mapselectfrm.check = childFrm.writedmap
                    ' The chosen bank is stored back on the form, so it also decides the bank for
                    ' later verifies with writeafterverify. Cancelling stops before any map read.
                    If mapselectfrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        childFrm.writedmap = mapselectfrm.result
                    Else
                        mapselectfrm.Dispose()
                        Return False
                    End If
                    mapselectfrm.Dispose()
                Else
                    childFrm.writedmap = 0
                End If
            End If
        Else
            childFrm.writedmap = 0
        End If
        ' The first bank is the default. Only writedmap = 1 with a second bank present switches to
        ' MAP_BANK_1.
        bankvalue = Appsetting.MAP_BANK(childFrm.dataType)
        If Appsetting.MAP_BANK_1(childFrm.dataType) <> 0 And childFrm.writedmap = 1 Then
            bankvalue = Appsetting.MAP_BANK_1(childFrm.dataType)
        End If
        ' This read replaces the settings data left in readTemp, so every offset below refers to
        ' the map bank.
        If readdata(My.Resources.Resources.title_data_verify, New Integer() {bankvalue}) = False Then
            Return False
        End If

        errortxt = ""
        warningtxt = ""
        message = ""

        ' Each column is one big-endian 16-bit word at byte count*2. For signed types, values of
        ' 32768 and above wrap to negative: bytes 0xFF,0x38 give 65336, minus 65536 is -200, and a
        ' MAP_POINTADJUST of 10 makes that -20. The loop stops at the first bad column, so at most
        ' one map problem is reported.
        For count = 0 To Appsetting.SPDCOLUM(childFrm.dataType) - 1
            value1 = readTemp((0 + count) * 2 + 0) * 256 + readTemp((0 + count) * 2 + 1)
            If Appsetting.MAP_SIGNFLAG(childFrm.dataType) = True Then
                If value1 >= 32768 Then
                    value1 = value1 - 65536
                End If
            End If
            value1 = value1 / Appsetting.MAP_POINTADJUST(childFrm.dataType)
            ' The range check against the model limits runs before the comparison, so a corrupt
            ' value is reported as Data Value rather than as a mismatch.
            If value1 > ModelSetting.VALUE_MAX(childFrm.dataType) Or value1 < ModelSetting.VALUE_MIN(childFrm.dataType) Then
                errortxt &= vbLf & "Data Value: Rpm=" & count * Appsetting.SPDRESOLUTION(childFrm.dataType) & " Read=" & value1
                Exit For
            End If
            ' The expected value comes from row 0 of the grid, one column per speed step. The
            ' reported Rpm is the column index times SPDRESOLUTION.
            value2 = childFrm.DataGridViewUserControl1.Item(count, 0).Value
            If value2 <> value1 Then
                errortxt &= vbLf & "Map Data: Rpm=" & count * Appsetting.SPDRESOLUTION(childFrm.dataType) & " Data=" & value2 & " Read=" & value1
                Exit For
            End If
            If errortxt <> "" Then
                Exit For
            End If
        Next
        ' message is only seeded when the map matched; otherwise the summary begins directly with
        ' the text field results.
        If errortxt = "" Then
            message = "Map Data: OK"
        End If


        'Compare Cam Open and Cam Close.
        camdegree = ((readTemp(64) * 256 + readTemp(65) + 32768) Mod 65536 - 32768) / 10
        ' Bytes 64 and 65 hold the open angle and bytes 66 and 67 the close angle, each a signed
        ' 16-bit value in tenths of a degree. Adding 32768, taking Mod 65536 and subtracting 32768
        ' turns 0xFF,0xCE (65486) into -50, giving -5.0, while 0x00,0x96 stays 150, giving 15.0. A
        ' mismatch is an error, and a match adds nothing to the summary.
        If camdegree = childFrm.openCamAngle Then

        Else
            errortxt &= vbLf & "Open Cam Angle = " & camdegree
        End If
        camdegree = ((readTemp(66) * 256 + readTemp(67) + 32768) Mod 65536 - 32768) / 10
        If camdegree = childFrm.closeCamAngle Then

        Else
            errortxt &= vbLf & "Close Cam Angle = " & camdegree
        End If


        'Compare Version
        readString = ByteToString(512, 32).TrimEnd(vbNullChar, " ")
        ' Text fields are fixed-width blocks from byte 512 on, sized 32, 32, 32, 32, 128 and 256
        ' bytes. Each is trimmed of trailing nulls and spaces before the comparison. A difference
        ' here is only a warning.
        If childFrm.version <> readString Then
            warningtxt &= vbLf & "Version: Data=" & childFrm.version & " Read=" & readString
        Else
            message &= vbLf & "Version: OK"
        End If

        'Compare Model
        readString = ByteToString(544, 32).TrimEnd(vbNullChar, " ")
        If childFrm.model <> readString Then
            warningtxt &= vbLf & "Model: Data=" & childFrm.model & " Read=" & readString
        Else
            message &= vbLf & "Model: OK"
        End If

        'Compare WriteDate
        readString = ByteToString(576, 32).TrimEnd(vbNullChar, " ")
        If childFrm.writedate <> readString Then
            warningtxt &= vbLf & "Write Date: Data=" & childFrm.writedate & " Read=" & readString
        Else
            message &= vbLf & "Write Date: OK"
        End If

        'Compare Data type
        readString = ByteToString(608, 32).TrimEnd(vbNullChar, " ")
        ' The data type is checked against the constant configured for this type, not against a
        ' value stored on the form.
        If Appsetting.DATATYPE_CONST(childFrm.dataType) <> readString Then
            warningtxt &= vbLf & "Data type: Data=" & Appsetting.DATATYPE_CONST(childFrm.dataType) & " Read=" & readString
        Else
            message &= vbLf & "Data type: OK"
        End If

        'Compare FileName
        readString = ByteToString(640, 128).TrimEnd(vbNullChar, " ")
        If childFrm.filename <> readString Then
            warningtxt &= vbLf & "File Name: Data=" & childFrm.filename & " Read=" & readString
        Else
            message &= vbLf & "File Name: OK"
        End If

        'Compare Comment
        readString = ByteToString(768, 256).TrimEnd(vbNullChar, " ")
        If childFrm.comment <> readString Then
            warningtxt &= vbLf & "Comment: Data=" & childFrm.comment & " Read=" & readString
        Else
            message &= vbLf & "Comment: OK"
        End If

        'Display MessageBox Since Each Step is read Differently. But take as same as considering each step independently. 
        If errortxt <> "" And warningtxt <> "" Then
            ' Errors take priority. When both lists are non-empty, the error box shows the errors
            ' followed by the warnings.
            MessageBox.Show(message & vbLf & vbLf & My.Resources.Resources.data_verify_error & errortxt & warningtxt, My.Resources.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If errortxt <> "" Then
                MessageBox.Show(message & vbLf & vbLf & My.Resources.Resources.data_verify_error & errortxt, My.Resources.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf warningtxt <> "" Then
                MessageBox.Show(message & vbLf & vbLf & My.Resources.Resources.data_verify_warn & warningtxt, My.Resources.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' With no problems found, the completion text depends on whether this verify
                ' followed a write.
                If writeafterverify Then
                    MessageBox.Show(My.Resources.Resources.data_write_complete, My.Resources.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(My.Resources.Resources.data_verify_complete, My.Resources.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
        Return True 'Still return True to keep the dataform in case use find solution in error.
    End Function

    ''' <summary>
    ''' Runs the same comparison as VerifyTimingData but takes its data from arguments, so no open
    ''' form is needed. map picks the bank directly, with no settings read or prompt, and MAP_NAME
    ''' prefixes the read title and every box. batch skips the write-date check and the success box.
    ''' Return values follow the same rules, but there is no cancel path.
    ''' </summary>
    Public Function timingForm_Verify(ByVal maindata As System.Array, ByVal camopen As Decimal, ByVal camclose As Decimal, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String, ByVal map As Integer, Optional ByVal writeafterverify As Boolean = False, Optional ByVal batch As Boolean = False) As Boolean

        If Not ConnectToolStripMenuItem.Checked Then
            Connect()
            If Not ConnectToolStripMenuItem.Checked Then
                Return False
            End If
        End If

        Dim camdegree As Decimal

        Dim message As String = ""
        Dim errortxt As String = ""
        Dim warningtxt As String = ""

        Dim value1 As Object
        Dim value2 As Decimal
        Dim count As Integer


        Dim readString As String
        Dim bankvalue As Integer
        bankvalue = Appsetting.MAP_BANK(datatype)
        ' map = 1 chooses the second bank only when one exists; any other value uses MAP_BANK.
        If Appsetting.MAP_BANK_1(datatype) <> 0 And map = 1 Then
            bankvalue = Appsetting.MAP_BANK_1(datatype)
        End If
        If readdata(Appsetting.MAP_NAME(datatype) & My.Resources.Resources.title_data_verify, New Integer() {bankvalue}) = False Then
            Return False
        End If

        errortxt = ""
        warningtxt = ""
        message = ""

        For count = 0 To Appsetting.SPDCOLUM(datatype) - 1
            value1 = readTemp((0 + count) * 2 + 0) * 256 + readTemp((0 + count) * 2 + 1)
            If Appsetting.MAP_SIGNFLAG(datatype) = True Then
                If value1 >= 32768 Then
                    value1 = value1 - 65536
                End If
            End If
            value1 = value1 / Appsetting.MAP_POINTADJUST(datatype)
            If value1 > ModelSetting.VALUE_MAX(datatype) Or value1 < ModelSetting.VALUE_MIN(datatype) Then
                errortxt &= vbLf & "Data Value: Rpm=" & count * Appsetting.SPDRESOLUTION(datatype) & " Read=" & value1
                Exit For
            End If
            ' maindata is indexed by column, in the same order as the words read from the bank, so
            ' it must hold at least SPDCOLUM entries.
            value2 = maindata(count)
            If value2 <> value1 Then
                errortxt &= vbLf & "Map Data: Rpm=" & count * Appsetting.SPDRESOLUTION(datatype) & " Data=" & value2 & " Read=" & value1
                Exit For
            End If
            If errortxt <> "" Then
                Exit For
            End If
        Next
        If errortxt = "" Then
            message = "Map Data: OK"
        End If


        'Compare Cam Open and Cam Close.
        camdegree = ((readTemp(64) * 256 + readTemp(65) + 32768) Mod 65536 - 32768) / 10
        If camdegree = camopen Then

        Else
            errortxt &= vbLf & "Open Cam Angle = " & camdegree
        End If
        camdegree = ((readTemp(66) * 256 + readTemp(67) + 32768) Mod 65536 - 32768) / 10
        If camdegree = camclose Then

        Else
            errortxt &= vbLf & "Close Cam Angle = " & camdegree
        End If

        'Compare Version
        readString = ByteToString(512, 32).TrimEnd(vbNullChar, " ")
        If version <> readString Then
            warningtxt &= vbLf & "Version: Data=" & version & " Read=" & readString
        Else
            message &= vbLf & "Version: OK"
        End If

        'Compare Model
        readString = ByteToString(544, 32).TrimEnd(vbNullChar, " ")
        If model <> readString Then
            warningtxt &= vbLf & "Model: Data=" & model & " Read=" & readString
        Else
            message &= vbLf & "Model: OK"
        End If

        'Compare WriteDate
        readString = ByteToString(576, 32).TrimEnd(vbNullChar, " ")
        ' In batch mode a differing write date is still reported as OK, so only the other text
        ' fields can raise warnings.
        If writedate <> readString And Not batch Then
            warningtxt &= vbLf & "Write Date: Data=" & writedate & " Read=" & readString
        Else
            message &= vbLf & "Write Date: OK"
        End If

        'Compare Data type
        readString = ByteToString(608, 32).TrimEnd(vbNullChar, " ")
        If Appsetting.DATATYPE_CONST(datatype) <> readString Then
            warningtxt &= vbLf & "Data type: Data=" & Appsetting.DATATYPE_CONST(datatype) & " Read=" & readString
        Else
            message &= vbLf & "Data type: OK"
        End If

        'Compare FileName
        readString = ByteToString(640, 128).TrimEnd(vbNullChar, " ")
        If filename <> readString Then
            warningtxt &= vbLf & "File Name: Data=" & filename & " Read=" & readString
        Else
            message &= vbLf & "File Name: OK"
        End If

        'Compare Comment
        readString = ByteToString(768, 256).TrimEnd(vbNullChar, " ")
        If comment <> readString Then
            warningtxt &= vbLf & "Comment: Data=" & comment & " Read=" & readString
        Else
            message &= vbLf & "Comment: OK"
        End If

        'Display MessageBox Since Each Step is read Differently. But take as same as considering each step independently. 
        If errortxt <> "" And warningtxt <> "" Then
            ' Each box starts with the map name on its own line. Errors and warnings are still
            ' shown in batch mode.
            MessageBox.Show(Appsetting.MAP_NAME(datatype) & vbLf & message & vbLf & vbLf & My.Resources.Resources.data_verify_error & errortxt & warningtxt, My.Resources.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If errortxt <> "" Then
                MessageBox.Show(Appsetting.MAP_NAME(datatype) & vbLf & message & vbLf & vbLf & My.Resources.Resources.data_verify_error & errortxt, My.Resources.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf warningtxt <> "" Then
                MessageBox.Show(Appsetting.MAP_NAME(datatype) & vbLf & message & vbLf & vbLf & My.Resources.Resources.data_verify_warn & warningtxt, My.Resources.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' Batch runs show nothing when everything matches.
                If Not batch Then
                    If writeafterverify Then
                        MessageBox.Show(My.Resources.Resources.data_write_complete, My.Resources.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(My.Resources.Resources.data_verify_complete, My.Resources.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        End If

        Return True 'Still return True to keep the dataform in case use find solution in error.
    End Function
End Class
