' Reads three kinds of tables from the connected device into editor forms: a two-dimensional map
' with up to three auxiliary curves, a pump table with enrichment values, and a one-dimensional
' timing table with two angles. Each reader first makes sure the connection is up. It may read the
' settings block and let the user pick between two banks when bit 0 of the word at bytes 16-17 is
' set. It then calls readdata for the chosen address and decodes readTemp as big-endian 16-bit
' words, high byte first, optionally signed and scaled down. A map value outside the model's
' limits shows an error, closes ProgDialog and returns False. Otherwise header strings are taken
' from fixed offsets, everything goes to the matching form-creation method, and the reader returns
' True.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Function readMap1(ByVal dtype As Integer) As Boolean
        ' The menu item's check state serves as the connection flag; Connect is tried once, and
        ' the method gives up with False if the flag is still off afterwards.
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If

        Dim map_comment As String
        Dim BaseEEpromAddr As Integer
        Dim mapdata(,) As Decimal
        Dim subform(), subform2(), subform3() As Decimal
        Dim writedate As String

        Dim data16 As Integer
        Dim data2Select As Integer = 0
        Dim j As Integer
        Dim i32BaseEEpromAddr As Integer
        Dim databuf, subdata, subdata2, subdata3 As Decimal
        Dim de_ser_SubX, de_ser_SubX2, de_ser_SubX3 As Integer
        Dim de_ser_x As Integer
        Dim typestring, model, version As String
        Dim filename As String

        '機能設定読込
        If Appsetting.MAP_BANK_1(dtype) <> 0 Then
            ' Only types with a nonzero second-bank address reach this settings read; the others
            ' go straight to bank 0 without offering a choice.
            If readdata(My.Resources.title_setting_read, {Appsetting.SETTING_BANK}) = False Then
                Return False
            End If

            ' Bit 0 of this big-endian word enables the second bank; for example bytes 0x00 and
            ' 0x01 give 1, so the bank dialog is shown.
            data16 = (CInt(readTemp(16)) * 256 + CInt(readTemp(17)))

            If (data16 And &H1) <> 0 Then
                Dim mapselectform As New MapSelectForm
                mapselectform.mapname = Appsetting.MAP_NAME(dtype)
                mapselectform.check = 0
                ' Cancelling the dialog aborts the whole read with False; the dialog is disposed
                ' on both paths.
                If mapselectform.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    data2Select = mapselectform.result
                Else
                    mapselectform.Dispose()
                    Return False
                End If
                mapselectform.Dispose()
            Else
                data2Select = 0
            End If
        Else
            data2Select = 0
        End If

        ' MAP_BANK and MAP_BANK_H are the two base addresses for bank 0; a dialog result of 1
        ' swaps in the second bank's pair, and any other result keeps bank 0.
        BaseEEpromAddr = Appsetting.MAP_BANK(dtype)
        i32BaseEEpromAddr = Appsetting.MAP_BANK_H(dtype)
        If data2Select = 1 Then
            BaseEEpromAddr = Appsetting.MAP_BANK_1(dtype)
            i32BaseEEpromAddr = Appsetting.MAP_BANK_1H(dtype)
        End If

        ' ReDim takes upper bounds, so the map has SPDCOLUM+1 by 21 cells, while the loop below
        ' fills columns 0 to SPDCOLUM-1.
        ReDim mapdata(Appsetting.SPDCOLUM(dtype), 20)
        ReDim subform(Appsetting.SUBFORM_COLUM(dtype))
        ReDim subform2(Appsetting.SUBFORM2_COLUM(dtype))
        ReDim subform3(Appsetting.SUBFORM3_COLUM(dtype))

        'マップデータ読込
        ' １ｋバイトまで読み込む必要あり
        If Appsetting.SPDCOLUM(dtype) > 32 Then
            ' Tables wider than 32 columns need the second pair of blocks; the decoding below
            ' takes columns 32 and up from offset 2048 of readTemp, after the 2048 bytes of the
            ' first pair.
            If readdata(My.Resources.title_data_read, {BaseEEpromAddr, BaseEEpromAddr + 1024, i32BaseEEpromAddr, i32BaseEEpromAddr + 1024}) = False Then
                Return False
            End If
        Else
            If readdata(My.Resources.title_data_read, {BaseEEpromAddr, BaseEEpromAddr + 1024}) = False Then
                Return False
            End If
        End If

        ' Rows are stored with 32 words each, whatever the table width, so column x of row j is at
        ' byte (j*32+x)*2; row 1, column 3 is bytes 70-71. Rows are flipped into mapdata(x, 20-j),
        ' so raw row 0 lands at the last row index.
        For de_ser_x = 0 To Appsetting.SPDCOLUM(dtype) - 1
            For j = 0 To 20
                If de_ser_x < 32 Then
                    data16 = (CInt(readTemp((j * 32 + de_ser_x) * 2 + 0)) * 256 + CInt(readTemp((j * 32 + de_ser_x) * 2 + 1)))
                    databuf = CDec(data16)
                Else
                    data16 = (CInt(readTemp((j * 32 + de_ser_x - 32) * 2 + 0 + 2048)) * 256 + CInt(readTemp((j * 32 + de_ser_x - 32) * 2 + 1 + 2048)))
                    databuf = CDec(data16)
                End If
                ' With the sign flag, a raw 65535 becomes -1 before scaling; without it, values
                ' stay in 0-65535.
                If Appsetting.MAP_SIGNFLAG(dtype) = True AndAlso databuf >= 32768 Then
                    databuf = databuf - 65536
                End If
                databuf = databuf / Appsetting.MAP_POINTADJUST(dtype)
                ' The error text labels row j as j*5 percent and column x as x times
                ' SPDRESOLUTION; row 4, column 10 with resolution 500 reads Th=20% Rpm=5000.
                If databuf > ModelSetting.VALUE_MAX(dtype) Or databuf < ModelSetting.VALUE_MIN(dtype) Then
                    MessageBox.Show(My.Resources.comm_failure_num & vbLf & "Map Th=" & CStr(j * 5) & "% Rpm=" & CStr(de_ser_x * Appsetting.SPDRESOLUTION(dtype)) & " Read=" & CStr(databuf) & vbLf & vbLf,
                                            My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgDialog.Close()
                    Return False
                End If

                mapdata(de_ser_x, 20 - j) = databuf
            Next j
        Next de_ser_x
        ' The 21 map rows take 21*32*2 = 1344 bytes, so the first curve starts at 1344, with its
        ' columns 32 and up again 2048 bytes further on.
        If ModelSetting.SUBFORM_FLAG(dtype) Then
            For de_ser_SubX = 0 To Appsetting.SUBFORM_COLUM(dtype) - 1
                'SUBFORMデータ読込
                If de_ser_SubX < 32 Then
                    data16 = (CInt(readTemp((de_ser_SubX) * 2 + 1344)) * 256 + CInt(readTemp((de_ser_SubX) * 2 + 1344 + 1)))
                Else
                    data16 = (CInt(readTemp(((de_ser_SubX - 32) * 2 + 1344 + 2048))) * 256 + CInt(readTemp(((de_ser_SubX - 32) * 2 + 1344 + 1 + 2048))))
                End If
                subdata = (CDec(data16))

                ' For this curve, signedness follows the map's sign flag.
                If Appsetting.MAP_SIGNFLAG(dtype) = True AndAlso subdata >= 32768 Then
                    subdata = subdata - 65536
                End If
                subdata = subdata / Appsetting.SUBFORM_POINTADJUST(dtype)
                ' Rounds to steps of 1/COMPLEMENT; with COMPLEMENT 10, 1.234 becomes 12.34, then
                ' 12, then 1.2. Convert.ToInt32 rounds exact halves to the even integer.
                subdata = Convert.ToInt32(subdata * Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(dtype)) / Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(dtype)
                If subdata > ModelSetting.SUBFORM_Y_MAX(dtype) Or subdata < ModelSetting.SUBFORM_Y_MIN(dtype) Then
                    MessageBox.Show(My.Resources.comm_failure_num &
                        vbLf & Appsetting.SUBFORM_TITLE(dtype) & ": Rpm=" & de_ser_SubX * Appsetting.SUBFORM_RESOLUTION(dtype) &
                        " Read=" & subdata & vbLf & vbLf,
                        My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgDialog.Close()
                    Return False
                End If
                subform(de_ser_SubX) = subdata
            Next de_ser_SubX
        End If
        ' The second curve is 32 words after the first, at 1408. It is always decoded as signed,
        ' whatever MAP_SIGNFLAG says, and all its columns come from the first block.
        If ModelSetting.SUBFORM2_FLAG(dtype) Then
            For de_ser_SubX2 = 0 To Appsetting.SUBFORM2_COLUM(dtype) - 1
                data16 = (CInt(readTemp((de_ser_SubX2) * 2 + 1408)) * 256 + CInt(readTemp((de_ser_SubX2) * 2 + 1408 + 1)))
                subdata2 = CDec(data16)
                If subdata2 >= 32768 Then
                    subdata2 = subdata2 - 65536
                End If
                subdata2 = subdata2 / Appsetting.SUBFORM2_POINTADJUST(dtype)
                subdata2 = Convert.ToInt32(subdata2 * Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(dtype)) / Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(dtype)
                If subdata2 > ModelSetting.SUBFORM2_Y_MAX(dtype) Or subdata2 < ModelSetting.SUBFORM2_Y_MIN(dtype) Then
                    ' The reported x is index*RESOLUTION + XMIN; index 3 with resolution 10 and
                    ' XMIN -20 reports x=10.
                    MessageBox.Show(My.Resources.comm_failure_num & vbLf & Appsetting.SUBFORM2_TITLE(dtype) & ": x=" & de_ser_SubX2 * Appsetting.SUBFORM2_RESOLUTION(dtype) + Appsetting.SUBFORM2_XMIN(dtype) & " Read=" & subdata2 & vbLf & vbLf,
                                    My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgDialog.Close()
                    Return False
                End If

                subform2(de_ser_SubX2) = subdata2
            Next de_ser_SubX2
        End If
        ' The third curve follows at 1472. Like the second it is always signed, but it is only
        ' scaled, without the rounding step used for the first two curves.
        If ModelSetting.SUBFORM3_FLAG(dtype) Then
            For de_ser_SubX3 = 0 To Appsetting.SUBFORM3_COLUM(dtype) - 1
                data16 = (CInt(readTemp((de_ser_SubX3) * 2 + 1472)) * 256 + CInt(readTemp((de_ser_SubX3) * 2 + 1472 + 1)))

                subdata3 = CDec(data16)
                If subdata3 >= 32768 Then
                    subdata3 = subdata3 - 65536
                End If
                subdata3 = subdata3 / Appsetting.SUBFORM3_POINTADJUST(dtype)
                If subdata3 > ModelSetting.SUBFORM3_Y_MAX(dtype) Or subdata3 < ModelSetting.SUBFORM3_Y_MIN(dtype) Then
                    MessageBox.Show(My.Resources.comm_failure_num & vbLf & Appsetting.SUBFORM3_TITLE(dtype) & ": x=" & de_ser_SubX3 * Appsetting.SUBFORM3_RESOLUTION(dtype) + Appsetting.SUBFORM3_XMIN(dtype) & " Read=" & subdata3 & vbLf & vbLf,
                                    My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgDialog.Close()
                    Return False
                End If
                subform3(de_ser_SubX3) = subdata3
            Next de_ser_SubX3
        End If

        ' Header text follows the curves at 1536: four 32-byte fields, a 128-byte file name and a
        ' 256-byte comment ending at 2048. Trim strips padding NULs and spaces from both ends.
        version = ByteToString(1536, 32).Trim(vbNullChar, " ")
        model = ByteToString(1568, 32).Trim(vbNullChar, " ")
        writedate = ByteToString(1600, 32).Trim(vbNullChar, " ")
        typestring = ByteToString(1632, 32).Trim(vbNullChar, " ")
        filename = ByteToString(1664, 128).Trim(vbNullChar, " ")

        map_comment = ByteToString(1792, 256).Trim(vbNullChar, " ")
        ' All three curve arrays are always sized, so they are passed even when their flags are
        ' off; in that case they hold only zeros.
        tableForm_Create(mapdata, subform, subform2, subform3, dtype, typestring.TrimEnd(), filename.TrimEnd(), "", writedate.TrimEnd(), "", version.TrimEnd(), model.TrimEnd(), map_comment.TrimEnd())
        Return True
    End Function
    ''' <summary>
    ''' Unlike the other readers, this one always reads the settings block and offers the bank
    ''' choice whenever bit 0 is set, then reads one block from PUMP_BANK or, for result 1,
    ''' PUMP_BANK1.
    ''' </summary>
    Public Function readPumpdata() As Boolean
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If

        Dim pumpdata(,) As Decimal
        Dim enrichdata() As Decimal
        Dim between As Decimal
        Dim s_pump, crank_pump, crank_timing As Decimal
        Dim s_pump_Valve, crank_timing_ena As Integer
        Dim de_ser_VMap, de_ser_VSpd As Integer
        Dim data16 As Integer
        Dim data2Select As Integer = 0
        Dim databuf As Decimal
        Dim de_ser_x As Integer

        '機能設定読込
        Dim mapselectform As MapSelectForm
        If readdata(My.Resources.title_setting_read, {Appsetting.SETTING_BANK}) = False Then
            Return False
        End If
        data16 = (CInt(readTemp(16)) * 256 + CInt(readTemp(17)))

        If (data16 And &H1) <> 0 Then
            mapselectform = New MapSelectForm
            mapselectform.mapname = Appsetting.PUMP_NAME
            mapselectform.check = 0
            If mapselectform.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                data2Select = mapselectform.result
            Else
                mapselectform.Dispose()
                Return False
            End If
            mapselectform.Dispose()
        Else
            data2Select = 0

        End If
        ' Only rows 0-1 and columns 0-15 are filled below; the extra index in each dimension stays
        ' zero.
        ReDim pumpdata(2, 16)
        ReDim enrichdata(ModelSetting.ENRICH_COLUM)
        Dim pumpAddress As Integer
        pumpAddress = Appsetting.PUMP_BANK
        If data2Select = 1 Then
            pumpAddress = Appsetting.PUMP_BANK1

        End If

        'マップデータ読込
        If readdata(My.Resources.title_data_read, {pumpAddress}) = False Then
            Return False
        End If
        ' Bytes 0-1 hold a switch: exactly 1 becomes -1, the Visual Basic value of True, and any
        ' other value becomes 0.
        s_pump = CDec(CInt(readTemp(0)) * &H100 + CInt(readTemp(1)))
        If s_pump = 1 Then
            s_pump_Valve = -1
        Else
            s_pump_Valve = 0
        End If

        ' Bytes 2-3 are clamped to 100-5000 and divided by 1000, so between lies in 0.1-5.0; a raw
        ' 50 gives 0.1 and a raw 1500 gives 1.5.
        crank_pump = CDec(CInt(readTemp(2)) * 256 + CInt(readTemp(3)))
        If crank_pump < 100 Then
            crank_pump = 100
        End If
        If crank_pump > 5000 Then
            crank_pump = 5000
        End If
        between = crank_pump / 1000

        ' Bytes 6-7 are a second switch with the same 1-to-True rule; bytes 4-5 are not read.
        crank_timing = CDec(CInt(readTemp(6)) * 256 + CInt(readTemp(7)))
        If crank_timing = 1 Then
            crank_timing_ena = -1
        Else
            crank_timing_ena = 0
        End If


        ' Two rows of 16 unsigned, unscaled words start at 0x20, with row r at 0x20 + r*32; row 1,
        ' column 2 is bytes 0x44-0x45. Each row is checked against its own limits.
        For de_ser_VMap = 0 To 1
            For de_ser_VSpd = 0 To 15
                databuf = CInt(readTemp(de_ser_VMap * 32 + de_ser_VSpd * 2 + &H20)) * 256 + CInt(readTemp(de_ser_VMap * 32 + de_ser_VSpd * 2 + &H21))

                If databuf > ModelSetting.PUMPFORM_Y_MAX(de_ser_VMap) Or databuf < ModelSetting.PUMPFORM_Y_MIN(de_ser_VMap) Then
                    MessageBox.Show(My.Resources.comm_failure_num &
                        vbLf & "Map =" & CStr(de_ser_VMap) & " Rpm=" & CStr(de_ser_VSpd) &
                        " Read=" & CStr(databuf) & vbLf & vbLf,
                        My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgDialog.Close()
                    Return False
                End If
                pumpdata(de_ser_VMap, de_ser_VSpd) = databuf
            Next de_ser_VSpd
        Next de_ser_VMap

        For de_ser_x = 0 To ModelSetting.ENRICH_COLUM - 1
            ' Enrichment words start at byte 0x100, where 257 is the low byte of the same word.
            ' They are unsigned and divided by ENRICH_POINTADJUST_ENIGMA before the range check.
            data16 = (CInt(readTemp(de_ser_x * 2 + &H100)) * 256 + CInt(readTemp(de_ser_x * 2 + 257)))
            databuf = CDec(data16)
            databuf = databuf / Appsetting.ENRICH_POINTADJUST_ENIGMA
            If databuf > ModelSetting.ENRICHFORM_Y_MAX Or databuf < ModelSetting.ENRICHFORM_Y_MIN Then
                MessageBox.Show(My.Resources.comm_failure_num &
                    vbLf & " Open=" & CStr(de_ser_x) &
                    " Read=" & CStr(databuf) &
                    vbLf & vbLf,
                    My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ProgDialog.Close()
                Return False
            End If

            enrichdata(de_ser_x) = databuf
        Next de_ser_x

        Dim version, datatype, filename, model, writedate As String
        ' The header fields use the same sizes and order as the map header but start at 512, so
        ' the comment ends at 1024.
        version = ByteToString(512, 32).Trim(vbNullChar, " ")
        model = ByteToString(544, 32).Trim(vbNullChar, " ")
        writedate = ByteToString(576, 32).Trim(vbNullChar, " ")
        datatype = ByteToString(608, 32).Trim(vbNullChar, " ")
        filename = ByteToString(640, 128).Trim(vbNullChar, " ")
        Dim p_comment = ByteToString(768, 256).Trim(vbNullChar, " ")

        pumpForm_Create(pumpdata, enrichdata, s_pump_Valve, between, crank_timing_ena, datatype.TrimEnd(), filename.TrimEnd(), "", writedate.TrimEnd(), "", version.TrimEnd(), model.TrimEnd(), p_comment.TrimEnd())
        Return True
    End Function
    ''' <summary>
    ''' Reads a single block holding SPDCOLUM words from byte 0, the open and closed angles at bytes
    ''' 64-67, and header text from 512.
    ''' </summary>
    Public Function readTimingData(ByVal dtype As Integer) As Boolean
        If ConnectToolStripMenuItem.Checked = False Then
            Connect()
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If

        Dim filename As String
        Dim Base2EEpromAddr As Integer
        Dim OpenAngle, ClosedAngle As Decimal
        Dim mapdata() As Decimal
        Dim typestring As String
        Dim writedate, model, version As String

        Dim data16 As Integer
        Dim data2Select As Integer = 0
        Dim de_ser_X As Integer
        Dim databuf As Decimal


        '機能設定読込
        If Appsetting.MAP_BANK_1(dtype) <> 0 Then
            If readdata(My.Resources.title_setting_read, {Appsetting.SETTING_BANK}) = False Then
                Return False
            End If


            data16 = (CInt(readTemp(16)) * 256 + CInt(readTemp(17)))

            If (data16 And &H1) <> 0 Then
                Dim mapselectform As New MapSelectForm
                mapselectform.mapname = Appsetting.MAP_NAME(dtype)
                mapselectform.check = 0
                If mapselectform.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    data2Select = mapselectform.result
                Else
                    mapselectform.Dispose()
                    Return False
                End If
                mapselectform.Dispose()
            Else
                data2Select = 0
            End If
        Else
            data2Select = 0
        End If

        ' Only one base address is used here, so no second block pair is read even for wide
        ' tables.
        Base2EEpromAddr = Appsetting.MAP_BANK(dtype)
        If data2Select = 1 Then
            Base2EEpromAddr = Appsetting.MAP_BANK_1(dtype)
        End If

        ReDim mapdata(Appsetting.SPDCOLUM(dtype))

        'マップデータ読込
        If readdata(My.Resources.title_data_read, {Base2EEpromAddr}) = False Then
            Return False
        End If

        For de_ser_X = 0 To Appsetting.SPDCOLUM(dtype) - 1
            ' Column x is the word at bytes 2x and 2x+1, decoded and range-checked like a map
            ' cell; the error reports only the speed, x times SPDRESOLUTION.
            data16 = (CInt(readTemp((0 + de_ser_X) * 2 + 0)) * 256 + CInt(readTemp((0 + de_ser_X) * 2 + 1)))
            databuf = CDec(data16)

            If Appsetting.MAP_SIGNFLAG(dtype) = True AndAlso databuf >= 32768 Then
                databuf = databuf - 65536
            End If
            databuf = databuf / Appsetting.MAP_POINTADJUST(dtype)

            If databuf > ModelSetting.VALUE_MAX(dtype) Or databuf < ModelSetting.VALUE_MIN(dtype) Then
                MessageBox.Show(My.Resources.comm_failure_num &
                        vbLf & "Map Rpm=" & CStr(de_ser_X * Appsetting.SPDRESOLUTION(dtype)) &
                        " Read=" & CStr(databuf) &
                        vbLf & vbLf,
                    My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ProgDialog.Close()
                Return False
            End If

            mapdata(de_ser_X) = databuf
        Next de_ser_X
        ' The open angle is a signed word in tenths at bytes 64-65. For example, a raw 65486
        ' becomes -50 and then -5.0.
        data16 = (CInt(readTemp(64)) * 256 + CInt(readTemp(64 + 1)))

        databuf = CDec(data16)

        If databuf >= 32768 Then
            databuf = databuf - 65536
        End If
        databuf = databuf / 10

        ' Angles outside -180 to 180 are clamped rather than rejected; a raw 2000 becomes 200.0
        ' and is stored as 180.
        If databuf < -180 Then
            databuf = -180
        End If
        If databuf > 180 Then
            databuf = 180
        End If

        OpenAngle = databuf

        ' The closed angle uses the same encoding at bytes 66-67.
        data16 = (CInt(readTemp(66)) * 256 + CInt(readTemp(66 + 1)))

        databuf = CDec(data16)

        If databuf >= 32768 Then
            databuf = databuf - 65536
        End If
        databuf = databuf / 10

        If databuf < -180 Then
            databuf = -180
        End If
        If databuf > 180 Then
            databuf = 180
        End If

        ClosedAngle = databuf

        ' The header layout matches the pump block: four 32-byte fields from 512, a 128-byte file
        ' name at 640 and a 256-byte comment at 768.
        version = ByteToString(512, 32).Trim(vbNullChar, " ")
        model = ByteToString(544, 32).Trim(vbNullChar, " ")
        writedate = ByteToString(576, 32).Trim(vbNullChar, " ")
        typestring = ByteToString(608, 32).Trim(vbNullChar, " ")
        filename = ByteToString(640, 128).Trim(vbNullChar, " ")
        Dim map_comment = ByteToString(768, 256).Trim(vbNullChar, " ")

        ' The table, both angles, the type and the trimmed header fields go to timingForm_Create.
        ' True is returned after that call, whatever the form does.
        timingForm_Create(mapdata, OpenAngle, ClosedAngle, dtype, typestring.TrimEnd(), filename.TrimEnd(), "", writedate.TrimEnd(), "", version.TrimEnd(), model.TrimEnd(), map_comment.TrimEnd())

        Return True

    End Function

End Class
