' Reads a block back from the connected device and checks it against the caller's main map, up to
' three side tables and the header strings, then reports the result in a message box.
' tableForm_Verify connects if needed, picks the bank addresses, calls readdata and then decodes
' readTemp at fixed byte offsets: the main map from 0, side tables at 1344, 1408 and 1472, and
' text fields from 1536 to 2048. Numeric mismatches count as errors and header mismatches as
' warnings. At most one numeric fault is recorded per table.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function tableForm_Verify(ByVal maindata As Array, ByVal subdata As Array, ByVal subdata2 As Array, ByVal subdata3 As Array, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String, ByVal map As Integer, Optional ByVal writeafterverify As Boolean = False, Optional ByVal batch As Boolean = False) As Boolean

        Dim check_message As String
        Dim check_message2 As String
        Dim check_message3 As String

        ' Connection state is read from the menu item's check mark. If Connect does not leave it
        ' checked, the verify returns False before any read.
        If Not Me.ConnectToolStripMenuItem.Checked Then
            Call Connect()
            If Not Me.ConnectToolStripMenuItem.Checked Then Return False
        End If

        ' These are the default bank addresses. When map is 1 and an alternate bank is configured
        ' (MAP_BANK_1 is nonzero), both the base bank and the high bank switch to the alternate
        ' pair.
        Dim MAP_Bank_ As Integer = Appsetting.MAP_BANK(datatype)
        Dim MAP_BANK_H_ As Integer = Appsetting.MAP_BANK_H(datatype)

        If Appsetting.MAP_BANK_1(datatype) <> 0 And map = 1 Then
            MAP_Bank_ = Appsetting.MAP_BANK_1(datatype)
            MAP_BANK_H_ = Appsetting.MAP_BANK_1H(datatype)
        End If

        Dim i As Integer
        Dim j As Integer

        Dim readMapData As Object
        Dim mapData As Decimal

        Dim subdatal As Decimal
        Dim subdatal2 As Decimal
        Dim subdatal3 As Decimal

        Dim datav As Decimal
        Dim datav2 As Decimal
        Dim datav3 As Decimal

        ' Tables wider than 32 columns span two banks, so the high bank's addresses are requested
        ' as well. Its data is then indexed at offset 2048 in readTemp. Each bank is passed as its
        ' base address and base + 1024.
        If Appsetting.SPDCOLUM(datatype) > 32 Then
            If readdata(MAP_NAME(datatype) & My.Resources.title_data_verify, {MAP_Bank_, MAP_Bank_ + 1024, MAP_BANK_H_, MAP_BANK_H_ + 1024}) = False Then
                Return False
            End If
        Else
            If readdata(MAP_NAME(datatype) & My.Resources.title_data_verify, {MAP_Bank_, MAP_Bank_ + 1024}) = False Then
                Return False
            End If
        End If

        check_message = ""
        check_message3 = ""
        check_message2 = ""

        ' The main map has 21 throttle rows (j, from 0 to 100% in 5% steps) of 32 columns, and
        ' each cell is a big-endian 16-bit word. For column 3, row 2 the bytes are (2*32+3)*2 =
        ' 134 and 135. Column 35 uses the same position as column 3, plus 2048.
        For i = 0 To Appsetting.SPDCOLUM(datatype) - 1
            For j = 0 To 20
                If i < 32 Then
                    readMapData = readTemp((j * 32 + i) * 2 + 0) * 256 + readTemp((j * 32 + i) * 2 + 1)
                Else
                    readMapData = readTemp((j * 32 + i - 32) * 2 + 0 + 2048) * 256 + readTemp((j * 32 + i - 32) * 2 + 1 + 2048)
                End If
                ' For signed maps, words at or above 32768 are two's complement, so 65534 becomes
                ' -2. The scaled value is range-checked before it is compared.
                If MAP_SIGNFLAG(datatype) = True Then
                    If readMapData >= 32768 Then
                        readMapData = readMapData - 65536
                    End If
                End If
                ' Dividing by the point adjustment gives the displayed value. For example, raw
                ' 1234 with adjustment 10 reads as 123.4.
                readMapData = readMapData / MAP_POINTADJUST(datatype)
                If readMapData > VALUE_MAX(datatype) Or readMapData < VALUE_MIN(datatype) Then
                    check_message = check_message & vbLf & "Data Value: Th=" & CStr(j * 5) & "% Rpm=" & CStr(i * SPDRESOLUTION(datatype)) & " Read=" & readMapData
                    ' An out-of-range or mismatched cell ends this column. The check after the
                    ' inner loop then ends the whole scan, so at most one main-map fault is
                    ' reported.
                    Exit For
                Else
                    ' Rows in maindata run in reverse order, so read row j (throttle j*5%) is
                    ' compared with maindata(i, 20 - j).
                    mapData = maindata(i, 20 - j)
                    If mapData <> readMapData Then
                        check_message = check_message & vbLf & "Map Data: Th=" & CStr(j * 5) & "% Rpm=" & CStr(i * SPDRESOLUTION(datatype)) & " Data=" & mapData & " Read=" & readMapData
                        Exit For
                    End If
                End If
            Next
            If check_message <> "" Then
                Exit For
            End If
        Next

        If check_message = "" Then
            check_message2 = "Map Data: OK"
        End If


        ' Side table 1 holds one word per column starting at 1344, just past the 21*32*2 = 1344
        ' bytes of the main map. Beyond column 31 it moves into the high bank, like the map does.
        If SUBFORM_FLAG(datatype) = True Then
            For i = 0 To Appsetting.SUBFORM_COLUM(datatype) - 1
                If i < 32 Then
                    subdatal = readTemp(i * 2 + 1344) * 256 + readTemp(i * 2 + 1344 + 1)
                Else
                    subdatal = readTemp((i - 32) * 2 + 1344 + 2048) * 256 + readTemp((i - 32) * 2 + 1344 + 1 + 2048)
                End If
                If MAP_SIGNFLAG(datatype) = True Then
                    If subdatal >= 32768 Then
                        subdatal = subdatal - 65536
                    End If
                End If
                subdatal = subdatal / Appsetting.SUBFORM_POINTADJUST(datatype)
                ' The read value is rounded to the complement's resolution before comparing, and
                ' Convert.ToInt32 rounds halves to even. For example, raw 1235 with adjustment 100
                ' gives 12.35; with complement 10 that becomes 123.5, then 124, then 12.4.
                subdatal = Convert.ToInt32(subdatal * Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(datatype)) / Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(datatype)
                datav = subdata(i)
                If datav <> subdatal Then
                    check_message = check_message & vbLf & SUBFORM_TITLE(datatype) & ": RPM=" & i * SUBFORM_RESOLUTION(datatype) & " Data=" & datav & " Read=" & subdatal
                    Exit For
                End If
            Next
            ' The OK line is added only while check_message is still empty. So a failure in an
            ' earlier table also suppresses this table's OK line, although a mismatch here is
            ' still appended.
            If check_message = "" Then
                check_message2 = check_message2 & vbLf & SUBFORM_TITLE(datatype) & ": OK"
            End If
        End If


        ' Side table 2 starts at 1408, 64 bytes after side table 1, and is always sign-converted.
        ' The map and side table 1 are sign-converted only when MAP_SIGNFLAG is set. Its label is
        ' the point i*resolution + XMIN.
        If SUBFORM2_FLAG(datatype) = True Then
            For i = 0 To Appsetting.SUBFORM2_COLUM(datatype) - 1
                If i < 32 Then
                    subdatal2 = readTemp(i * 2 + 1408) * 256 + readTemp(i * 2 + 1408 + 1)
                Else
                    subdatal2 = readTemp((i - 32) * 2 + 1408 + 2048) * 256 + readTemp((i - 32) * 2 + 1408 + 1 + 2048)
                End If
                If subdatal2 >= 32768 Then
                    subdatal2 = subdatal2 - 65536
                End If
                subdatal2 = subdatal2 / Appsetting.SUBFORM2_POINTADJUST(datatype)
                subdatal2 = Convert.ToInt32(subdatal2 * Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(datatype)) / Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(datatype)
                datav2 = subdata2(i)
                If datav2 <> subdatal2 Then
                    check_message = check_message & vbLf & SUBFORM2_TITLE(datatype) & ": POINT=" & i * SUBFORM2_RESOLUTION(datatype) + SUBFORM2_XMIN(datatype) & " Data=" & datav2 & " Read=" & subdatal2
                    Exit For
                End If
            Next
            If check_message = "" Then
                check_message2 = check_message2 & vbLf & SUBFORM2_TITLE(datatype) & ": OK"
            End If
        End If

        ' Side table 3 sits at 1472 and is always sign-converted. It is compared after scaling
        ' only, with no rounding step.
        If SUBFORM3_FLAG(datatype) = True Then
            For i = 0 To Appsetting.SUBFORM3_COLUM(datatype) - 1
                If i < 32 Then
                    subdatal3 = readTemp(i * 2 + 1472) * 256 + readTemp(i * 2 + 1472 + 1)
                Else
                    subdatal3 = readTemp((i - 32) * 2 + 1472 + 2048) * 256 + readTemp((i - 32) * 2 + 1472 + 1 + 2048)
                End If
                If subdatal3 >= 32768 Then
                    subdatal3 = subdatal3 - 65536
                End If
                subdatal3 = subdatal3 / Appsetting.SUBFORM3_POINTADJUST(datatype)
                datav3 = subdata3(i)
                If datav3 <> subdatal3 Then
                    check_message = check_message & vbLf & SUBFORM3_TITLE(datatype) & ": POINT=" & i * SUBFORM3_RESOLUTION(datatype) + SUBFORM3_XMIN(datatype) & " Data=" & datav3 & " Read=" & subdatal3
                    Exit For
                End If
            Next
            If check_message = "" Then
                check_message2 = check_message2 & vbLf & SUBFORM3_TITLE(datatype) & ": OK"
            End If
        End If

        Dim readString As String
        Dim trimmedString As String

        'バージョン
        readString = ByteToString(1536, 32)
        ' Text fields are fixed-width and padded, so trailing NUL and space characters are
        ' stripped before comparing. Mismatches here go to check_message3, which is reported as a
        ' warning rather than an error.
        trimmedString = readString.TrimEnd(Chr(0), Chr(32))
        If version <> trimmedString Then
            check_message3 = check_message3 & vbLf & "Version: Data=" & version & " Read=" & trimmedString
        Else
            check_message2 = check_message2 & vbLf & "Version: OK"
        End If

        'モデル
        readString = ByteToString(1568, 32)
        trimmedString = readString.TrimEnd(Chr(0), Chr(32))
        If model <> trimmedString Then
            check_message3 = check_message3 & vbLf & "Model: Data=" & model & " Read=" & trimmedString
        Else
            check_message2 = check_message2 & vbLf & "Model: OK"
        End If

        '書込日付
        readString = ByteToString(1600, 32)
        trimmedString = readString.TrimEnd(Chr(0), Chr(32))
        ' In batch mode the write date is not compared and is always reported as OK.
        If writedate <> trimmedString And batch = False Then
            check_message3 = check_message3 & vbLf & "Write Date: Data=" & writedate & " Read=" & trimmedString
        Else
            check_message2 = check_message2 & vbLf & "Write Date: OK"
        End If

        'データ種類
        readString = ByteToString(1632, 32)
        trimmedString = readString.TrimEnd(Chr(0), Chr(32))
        ' The data type is checked against the constant configured for datatype, not against a
        ' caller argument.
        If DATATYPE_CONST(datatype) <> trimmedString Then
            check_message3 = check_message3 & vbLf & "Data type: Data=" & DATATYPE_CONST(datatype) & " Read=" & trimmedString
        Else
            check_message2 = check_message2 & vbLf & "Data type: OK"
        End If

        'ファイル名
        readString = ByteToString(1664, 128)
        ' The file name takes 128 bytes from 1664 and the comment takes 256 bytes from 1792, so
        ' the header ends at byte 2048.
        trimmedString = readString.TrimEnd(Chr(0), Chr(32))
        If filename <> trimmedString Then
            check_message3 = check_message3 & vbLf & "File Name: Data=" & filename & " Read=" & trimmedString
        Else
            check_message2 = check_message2 & vbLf & "File Name: OK"
        End If

        'コメント
        readString = ByteToString(1792, 256)
        trimmedString = readString.TrimEnd(Chr(0), Chr(32))
        If comment <> trimmedString Then
            check_message3 = check_message3 & vbLf & "Comment: Data=" & comment & " Read=" & trimmedString
        Else
            check_message2 = check_message2 & vbLf & "Comment: OK"
        End If

        ' Any numeric mismatch shows an error box, with the header warnings appended when there
        ' are both. Header mismatches alone show a warning box. A clean result shows a completion
        ' message only outside batch mode, using the write or the verify text depending on
        ' writeafterverify.
        If check_message <> "" And check_message3 <> "" Then
            MessageBox.Show(MAP_NAME(datatype) & vbLf & check_message2 & vbLf & vbLf & My.Resources.data_verify_error & check_message & check_message3, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf check_message <> "" Then
            MessageBox.Show(Appsetting.MAP_NAME(datatype) & vbLf & check_message2 & vbLf & vbLf & My.Resources.data_verify_error & check_message, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf check_message3 <> "" Then
            MessageBox.Show(Appsetting.MAP_NAME(datatype) & vbLf & check_message2 & vbLf & vbLf & My.Resources.data_verify_warn & check_message3, My.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf batch = False Then
            If writeafterverify = True Then
                MessageBox.Show(My.Resources.data_write_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(My.Resources.data_verify_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        ' True means the read and the comparison ran, not that the data matched; mismatches are
        ' only shown to the user. False comes only from a failed connection or a failed readdata
        ' call.
        Return True
    End Function

End Class
