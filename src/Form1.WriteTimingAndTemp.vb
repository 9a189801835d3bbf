' Builds the 4096-byte readTemp buffer for timing and temperature maps and sends it to the device.
' WriteTimingData and WriteTempData take their values from an open form. When the data type has a
' second bank and the setting bank allows it, they ask through MapSelectForm which bank to write.
' timingForm_Write and tempForm_Write take the same values as arguments and pick the bank from map
' without asking. Each path connects if needed, clears readTemp, packs any numbers as big-endian
' 16-bit words, adds text headers at bytes 512 to 1023 through StringToByte, then calls writedata;
' ByteToString reads those headers back out of readTemp.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class Form1
    Inherits Form

    'TimeingPointDATA書込み用の関数
    Public Function WriteTimingData(ByVal childFrm As TimingForm) As Boolean
        ' Connect is expected to check the menu item when it succeeds; if the item is still
        ' unchecked after one attempt, nothing is written and False is returned.
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If
        ' Only data types with a second bank offer a choice. The setting bank is read into
        ' readTemp here, so this must come before the buffer reset below, which wipes it.
        If MAP_BANK_1(childFrm.dataType) <> 0 Then '書込み先選択あり
            If readdata(My.Resources.title_setting_read, SETTING_BANK) = False Then
                Return False
            End If
            ' Bytes 16 and 17 form a big-endian word and only its bit 0 is tested. Example: bytes
            ' 0 and 3 give 3, the bit is set and the dialog is shown; with the bit clear,
            ' writedmap is forced to 0 and the first bank is used.
            If (readTemp(16) * 256 + readTemp(17)) And &H1 Then     'マップ書込み許可
                Dim MapSelectFrm As MapSelectForm = New MapSelectForm()
                MapSelectFrm.mapname = MAP_NAME(childFrm.dataType)
                ' The dialog starts from the form's previous choice, and the result is stored back
                ' on the form, so the next write starts from it.
                MapSelectFrm.check = childFrm.writedmap
                '書込み先選択
                If MapSelectFrm.ShowDialog() = DialogResult.OK Then
                    '記録場所取得
                    childFrm.writedmap = MapSelectFrm.result
                Else
                    ' Cancelling ends the whole write before readTemp is cleared or sent.
                    MapSelectFrm.Dispose()
                    Return False
                End If
                MapSelectFrm.Dispose()
            Else
                childFrm.writedmap = 0
            End If
        Else
            childFrm.writedmap = 0
        End If
        'バッファリセット
        For i As Integer = 0 To 4095
            ' Columns beyond SPDCOLUM and header slots that a string does not fill stay zero only
            ' because of this reset.
            readTemp(i) = 0
        Next

        Dim setparam As Decimal    '-79228162514264337593543950335 ～ -1.0 × 10-28,
        '0.0,
        '  1.0 × 10-28～79228162514264337593543950335
        '有効桁数  28～29桁
        Dim j As Integer
        ' Rows 0 to 20 each take 32 words (64 bytes). Row 0 holds the scaled grid values, row 1
        ' holds the cam open and close angles in its first two columns, and every other row is
        ' zero. Rows from 8 up fall on bytes 512 and beyond, so the header strings must be written
        ' after this loop or they would be zeroed.
        For j = 0 To 20
            For dataX As Integer = 0 To SPDCOLUM(childFrm.dataType) - 1
                If j = 0 Then      'Point調整あり
                    ' Example with a factor of 10: a cell of 12.3 becomes 123.
                    setparam = childFrm.DataGridViewUserControl1.Item(dataX, 0).Value * MAP_POINTADJUST(childFrm.dataType)
                ElseIf j = 1 Then 'Camopen 0.1
                    If dataX = 0 Then 'cam_open
                        ' Cam angles are stored in tenths of a degree. For an unsigned table a
                        ' negative value is turned into its 16-bit two's complement here, before
                        ' the type clamp below; a signed table's clamp does that itself.
                        ' Example: -12.5 gives -125, then 65536 - 125 = 65411 (&HFF83).
                        setparam = childFrm.openCamAngle * 10
                        ' Clamping first keeps the unsigned conversion below within 16 bits:
                        ' -32768 becomes 32768.
                        If setparam < -32768 Then
                            setparam = -32768
                        End If
                        If setparam < 0 And MAP_SIGNFLAG(childFrm.dataType) = False Then
                            setparam = &H10000 + setparam
                        End If
                    ElseIf dataX = 1 Then 'cam_close
                        setparam = childFrm.closeCamAngle * 10
                        If setparam < -32768 Then
                            setparam = -32768
                        End If
                        If setparam < 0 And MAP_SIGNFLAG(childFrm.dataType) = False Then
                            setparam = &H10000 + setparam
                        End If
                    Else
                        setparam = 0
                    End If
                Else
                    setparam = 0
                End If
                ' Signed tables clamp to -32768..32767 and then store negatives as two's
                ' complement, so -1 becomes 65535. Unsigned tables clamp to 0..65535, which leaves
                ' cam values already converted above as they are.
                If MAP_SIGNFLAG(childFrm.dataType) = True Then    'INT16書込み
                    If setparam > 32767 Then       '上限値
                        setparam = 32767
                    End If
                    If setparam < -32768 Then       '下限値
                        setparam = -32768
                    End If
                    If setparam < 0 Then
                        setparam = &H10000 + setparam
                    End If
                Else          'UINT16書込み
                    If setparam > 65535 Then       '上限値
                        setparam = 65535
                    End If
                    If setparam < 0 Then       '下限値
                        setparam = 0
                    End If
                End If
                ' Columns 0 to 31 go to the lower half of the buffer, and columns 32 and up go to
                ' the same row position offset by 2048. Example: row 1, column 33 lands at (32 +
                ' 1) * 2 + 2048 = 2114. Each word is written high byte first, so 65411 gives 255
                ' at the even byte and 131 at the odd one.
                If dataX > 31 Then
                    readTemp((j * 32 + dataX - 32) * 2 + 0 + 2048) = setparam \ 256
                    readTemp((j * 32 + dataX - 32) * 2 + 1 + 2048) = setparam And &HFF
                Else
                    readTemp((j * 32 + dataX) * 2 + 0) = setparam \ 256
                    readTemp((j * 32 + dataX) * 2 + 1) = setparam And &HFF
                End If
            Next
        Next

        ' Header fields: version at 512, model at 544, write time at 576 and type name at 608 (32
        ' bytes each), file name at 640 (128) and comment at 768 (256), filling up to byte 1023.
        StringToByte(512, childFrm.version, 32)
        StringToByte(544, childFrm.model, 32)
        ' The timestamp is also stored on the form, so the form keeps the time that was actually
        ' written.
        childFrm.writedate = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(576, childFrm.writedate, 32)
        StringToByte(608, DATATYPE_CONST(childFrm.dataType), 32)
        StringToByte(640, childFrm.filename, 128)
        StringToByte(768, childFrm.comment, 256)

        ' The second bank is used only when it exists and writedmap is 1. Any other value,
        ' including the 0 set above, keeps MAP_BANK.
        Dim writeadr As Integer = MAP_BANK(childFrm.dataType)
        If MAP_BANK_1(childFrm.dataType) <> 0 And childFrm.writedmap = 1 Then
            writeadr = MAP_BANK_1(childFrm.dataType)
        End If

        If writedata(My.Resources.title_data_write, writeadr) = False Then
            Return False
        End If
        Return True

    End Function
    '-------------------------------------------------------------------------------
    'TimingPointdataの書き込みと保存
    Public Function timingForm_Write(ByVal maindata As System.Array _
                                     , ByVal camopen As Decimal _
                                     , ByVal camclose As Decimal _
                                     , ByVal datatype As Integer _
                                     , ByVal typestring As String _
                                     , ByVal filename As String _
                                     , ByVal fullpathname As String _
                                     , ByVal writedate As String _
                                     , ByVal savedate As String _
                                     , ByVal version As String _
                                     , ByVal model As String _
                                     , ByVal comment As String _
                                     , ByVal map As Integer _
                                                                     ) As Boolean
        ' Same packing as WriteTimingData, but the values come from arguments and no dialog is
        ' shown. map alone chooses the bank, and since readdata is not called here, readTemp holds
        ' only what this method writes.
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If
        'バッファリセット
        For i As Integer = 0 To 4095
            readTemp(i) = 0
        Next

        Dim setparam As Decimal    '-79228162514264337593543950335 ～ -1.0 × 10-28,
        '0.0,
        '  1.0 × 10-28～79228162514264337593543950335
        '有効桁数  28～29桁

        For j As Integer = 0 To 20
            For dataX As Integer = 0 To SPDCOLUM(datatype) - 1
                If j = 0 Then      'Point調整あり
                    ' maindata is read by position, so it needs at least SPDCOLUM(datatype)
                    ' elements; Array.GetValue throws for an index out of range.
                    setparam = maindata.GetValue(dataX) * MAP_POINTADJUST(datatype)
                ElseIf j = 1 Then 'Camopen 0.1
                    If dataX = 0 Then 'cam_open
                        setparam = camopen * 10
                        If setparam < -32768 Then
                            setparam = -32768
                        End If
                        If setparam < 0 And MAP_SIGNFLAG(datatype) = False Then
                            setparam = &H10000 + setparam
                        End If
                    ElseIf dataX = 1 Then 'cam_close
                        setparam = camclose * 10
                        If setparam < -32768 Then
                            setparam = -32768
                        End If
                        If setparam < 0 And MAP_SIGNFLAG(datatype) = False Then
                            setparam = &H10000 + setparam
                        End If
                    Else
                        setparam = 0
                    End If
                Else
                    setparam = 0
                End If
                If MAP_SIGNFLAG(datatype) = True Then    'INT16書込み
                    If setparam > 32767 Then       '上限値
                        setparam = 32767
                    End If
                    If setparam < -32768 Then       '下限値
                        setparam = -32768
                    End If
                    If setparam < 0 Then
                        setparam = &H10000 + setparam
                    End If
                Else          'UINT16書込み
                    If setparam > 65535 Then       '上限値
                        setparam = 65535
                    End If
                    If setparam < 0 Then       '下限値
                        setparam = 0
                    End If
                End If
                If dataX > 31 Then
                    readTemp((j * 32 + dataX - 32) * 2 + 0 + 2048) = setparam \ 256
                    readTemp((j * 32 + dataX - 32) * 2 + 1 + 2048) = setparam And &HFF

                Else
                    readTemp((j * 32 + dataX) * 2 + 0) = setparam \ 256
                    readTemp((j * 32 + dataX) * 2 + 1) = setparam And &HFF
                End If
            Next
        Next

        StringToByte(512, version, 32)
        StringToByte(544, model, 32)
        ' writedate is ByVal, so the fresh timestamp reaches the device but not the caller.
        writedate = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(576, writedate, 32)
        StringToByte(608, DATATYPE_CONST(datatype), 32)
        StringToByte(640, filename, 128)
        StringToByte(768, comment, 256)


        Dim writeadr As Integer = MAP_BANK(datatype)
        If MAP_BANK_1(datatype) <> 0 And map = 1 Then
            writeadr = MAP_BANK_1(datatype)
        End If

        ' Unlike WriteTimingData, the title passed to writedata starts with the map name.
        If writedata(MAP_NAME(datatype) & My.Resources.title_data_write, writeadr) = False Then
            Return False
        End If
        Return True
    End Function
    '-------------------------------------------------------------------------------
    'TempPointDATA書込み用の関数
    Public Function WriteTempData(ByVal childFrm As TempForm) As Boolean
        ' Connection and bank selection follow the same steps as WriteTimingData; only the data
        ' area differs.
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If
        If MAP_BANK_1(childFrm.dataType) <> 0 Then '書込み先選択あり
            If readdata(My.Resources.title_setting_read, SETTING_BANK) = False Then
                Return False
            End If
            If (readTemp(16) * 256 + readTemp(17)) And &H1 Then     'マップ書込み許可
                Dim MapSelectFrm As MapSelectForm = New MapSelectForm()
                MapSelectFrm.mapname = MAP_NAME(childFrm.dataType)
                MapSelectFrm.check = childFrm.writedmap
                '書込み先選択
                If MapSelectFrm.ShowDialog() = DialogResult.OK Then
                    '記録場所取得
                    childFrm.writedmap = MapSelectFrm.result
                Else
                    MapSelectFrm.Dispose()
                    Return False
                End If
                MapSelectFrm.Dispose()
            Else
                childFrm.writedmap = 0
            End If
        Else
            childFrm.writedmap = 0
        End If

        'バッファリセット
        For i As Integer = 0 To 4095
            readTemp(i) = 0
        Next

        ' Only the subform values are packed, starting at byte 384, always as signed 16-bit words
        ' whatever MAP_SIGNFLAG says. When SUBFORM2_FLAG is off, the data area stays all zero and
        ' only the header is sent.
        If SUBFORM2_FLAG(childFrm.dataType) = True Then
            Dim setparam As Decimal    '-79228162514264337593543950335 ～ -1.0 × 10-28,
            '0.0,
            '  1.0 × 10-28～79228162514264337593543950335
            '有効桁数  28～29桁
            For subX As Integer = 0 To SUBFORM2_COLUM(childFrm.dataType) - 1
                setparam = childFrm.subdata2.GetValue(subX)
                ' Example with a factor of 10: -5.5 gives -55, which is stored below as 65536 - 55
                ' = 65481 (&HFFC9).
                setparam = setparam * SUBFORM2_POINTADJUST(childFrm.dataType)  'Point調整
                If setparam > 32767 Then       '上限値
                    setparam = 32767
                End If
                If setparam < -32768 Then       '下限値
                    setparam = -32768
                End If
                If setparam < 0 Then
                    setparam = &H10000 + setparam
                End If
                ' Word subX takes bytes 384 + 2 * subX (high byte) and the next one (low byte).
                readTemp(subX * 2 + 384) = setparam \ 256
                readTemp(subX * 2 + 384 + 1) = setparam And &HFF
            Next
        End If

        StringToByte(512, childFrm.version, 32)
        StringToByte(544, childFrm.model, 32)
        childFrm.writedate = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(576, childFrm.writedate, 32)
        StringToByte(608, DATATYPE_CONST(childFrm.dataType), 32)
        StringToByte(640, childFrm.filename, 128)
        StringToByte(768, childFrm.comment, 256)


        Dim writeadr As Integer = MAP_BANK(childFrm.dataType)
        If MAP_BANK_1(childFrm.dataType) <> 0 And childFrm.writedmap = 1 Then
            writeadr = MAP_BANK_1(childFrm.dataType)
        End If

        If writedata(My.Resources.title_data_write, writeadr) = False Then
            Return False
        End If
        Return True

    End Function
    '--------------------------------------------------------
    Public Function tempForm_Write(ByVal subdata2 As System.Array _
                         , ByVal datatype As Integer _
                         , ByVal typestring As String _
                         , ByVal filename As String _
                         , ByVal fullpathname As String _
                         , ByVal writedate As String _
                         , ByVal savedate As String _
                         , ByVal version As String _
                         , ByVal model As String _
                         , ByVal comment As String _
                         , ByVal map As Integer _
                                                         ) As Boolean

        ' Argument-driven counterpart of WriteTempData: there is no setting read and no dialog,
        ' map picks the bank, and the title carries the map name.
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If
        'バッファリセット
        For i As Integer = 0 To 4095
            readTemp(i) = 0
        Next

        If SUBFORM2_FLAG(datatype) = True Then
            Dim setparam As Decimal    '-79228162514264337593543950335 ～ -1.0 × 10-28,
            '0.0,
            '  1.0 × 10-28～79228162514264337593543950335
            '有効桁数  28～29桁
            For subX As Integer = 0 To SUBFORM2_COLUM(datatype) - 1
                ' subdata2 needs at least SUBFORM2_COLUM(datatype) elements, or GetValue throws.
                setparam = subdata2.GetValue(subX)
                setparam = setparam * SUBFORM2_POINTADJUST(datatype)  'Point調整
                If setparam > 32767 Then       '上限値
                    setparam = 32767
                End If
                If setparam < -32768 Then       '下限値
                    setparam = -32768
                End If
                If setparam < 0 Then
                    setparam = &H10000 + setparam
                End If
                readTemp(subX * 2 + 384) = setparam \ 256
                readTemp(subX * 2 + 384 + 1) = setparam And &HFF
            Next
        End If

        StringToByte(512, version, 32)
        StringToByte(544, model, 32)
        writedate = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(576, writedate, 32)
        StringToByte(608, DATATYPE_CONST(datatype), 32)
        StringToByte(640, filename, 128)
        StringToByte(768, comment, 256)


        Dim writeadr As Integer = MAP_BANK(datatype)
        If MAP_BANK_1(datatype) <> 0 And map = 1 Then
            writeadr = MAP_BANK_1(datatype)
        End If

        If writedata(MAP_NAME(datatype) & My.Resources.title_data_write, writeadr) = False Then
            Return False
        End If
        Return True

    End Function
    '-------------------------------------------------------------------------------
    Public Function ByteToString(ByVal startaddress As Integer, ByVal max As Integer) As String
        ' buff gets max + 1 elements because a VB array bound is the upper index. With max 32, i
        ' runs from 0 to 15 and fills buff(0) to buff(31), so the last element stays 0.
        Dim buff(max) As Byte
        For i As Double = 0 To (max - 1) / 2
            ' A word made of two 255 bytes is shown as two spaces. Any other word has its bytes
            ' swapped back, odd byte first, which undoes the layout that StringToByte writes.
            If (readTemp(startaddress + i * 2 + 1) = 255 And readTemp(startaddress + i * 2) = 255) Then
                buff(i * 2) = 32
                buff(i * 2 + 1) = 32
            Else
                buff(i * 2) = readTemp(startaddress + i * 2 + 1)
                buff(i * 2 + 1) = readTemp(startaddress + i * 2)
            End If
        Next
        ' Any zero bytes left in buff, such as the last element, are decoded as NUL characters in
        ' the result.
        Return Encoding.UTF8.GetString(buff)
    End Function

    Public Sub StringToByte(ByVal startaddress As Integer, ByVal str As String, ByVal max As Integer)
        ' The text is stored as UTF-8 and cut by byte count, not by character, to at most max
        ' bytes.
        Dim buff() As Byte = Encoding.UTF8.GetBytes(str)
        Dim length As Integer = buff.Length
        If length > max Then
            length = max
        End If
        ' Each byte pair is swapped: "AB" puts B at startaddress and A at startaddress + 1. For an
        ' odd length, the last byte goes to the odd slot with 0 before it. Example: the 19-byte
        ' timestamp runs i from 0 to 9, and i = 9 writes 0 at +18 and the last byte at +19. An
        ' empty string runs no iterations and leaves the slot as the reset left it.
        For i As Double = 0 To (length - 1) / 2
            If i * 2 + 1 >= length Then
                readTemp(startaddress + i * 2) = 0
            Else
                readTemp(startaddress + i * 2) = buff(i * 2 + 1)
            End If
            readTemp(startaddress + i * 2 + 1) = buff(i * 2)
        Next
    End Sub

End Class
