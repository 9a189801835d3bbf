' Reads a map table, up to three optional sub-tables and text metadata back from the connected
' device, compares them with the values held in a TableForm, and reports the result in a message
' box. VerifyMapDatagrid connects if needed and may read a setting bank to choose between two map
' bank sets. It then reads the map banks and decodes every comparison from fixed offsets of that
' data. Numeric mismatches are collected as errors and metadata mismatches as warnings, and only
' the first numeric mismatch of each table is kept. It returns False only when connecting or
' reading fails or the map selection is cancelled; mismatches still return True.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variable"

#End Region

#Region "Common Function"


    ''' <summary>
    ''' Verify Map Data and Subform Data between Read and Write
    ''' </summary>
    Public Function VerifyMapDatagrid(ByVal childFrm As TableForm, ByVal writeafterverify As Boolean) As Boolean
 
        ' Connect is attempted only when the menu item is unchecked, and the item's checked state
        ' serves as the connection flag both before and after the call.
        If Not Me.ConnectToolStripMenuItem.Checked Then
            Call Me.Connect()

            ' If the connection still is not established, nothing is read and the caller gets
            ' False.
            If Not Me.ConnectToolStripMenuItem.Checked Then
                Return False
            End If
        End If
        
        Dim mapStartBank As Integer
        ' Declared as Object so it can hold the raw word first and then the scaled, possibly
        ' fractional, value.
        Dim readMapData As Object

        'Check Map data first
        Dim MAPerrorStr As String = ""
        ' Collects metadata mismatches, which lead to a warning rather than an error.
        Dim subErrorStr As String = ""

        Dim readString As String
        Dim settingWord As Integer

        Dim mapStartBankH As Integer

        '########################################################################
        'Map start bank
        '########################################################################
        If Appsetting.MAP_BANK_1(childFrm.dataType) <> 0 Then
            ' After a write, writedmap already names the bank set that was written, so the setting
            ' bank is only consulted for a plain verify.
            If Not writeafterverify Then
                If Me.readdata(My.Resources.Resources.title_setting_read, New Integer() {Appsetting.SETTING_BANK}) = False Then Return False

                ' Bytes &H10 and &H11 form a big-endian word; for example, &H00 and &H01 give 1.
                settingWord = readTemp(&H10) * 256 + readTemp(&H11)
                ' Bit 0 of the setting word decides whether the user must pick the map to verify.
                ' With the bit clear, the primary banks (writedmap = 0) are used.
                If (settingWord And &H1S) Then
                    Dim tempMapSelectForm As New MapSelectForm
                    tempMapSelectForm.mapname = Appsetting.MAP_NAME(childFrm.dataType)
                    ' The dialog starts from the current choice, so repeated verifies keep the
                    ' last selection.
                    tempMapSelectForm.check = childFrm.writedmap
                    If tempMapSelectForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        childFrm.writedmap = tempMapSelectForm.result
                    Else
                        ' Cancelling disposes the dialog and aborts the whole verify with False
                        ' before any map data is read.
                        tempMapSelectForm.Dispose()
                        Return False
                    End If
                    tempMapSelectForm.Dispose()
                Else
                    childFrm.writedmap = 0
                End If
            End If
        Else
            ' A type without a second map bank always verifies the primary banks.
            childFrm.writedmap = 0
        End If
       
        '########################################################################
        'Map start address
        '########################################################################
        mapStartBank = Appsetting.MAP_BANK(childFrm.dataType)
        ' The high banks hold columns 32 and up and are only read when the table has more than 32
        ' speed columns.
        mapStartBankH = Appsetting.MAP_BANK_H(childFrm.dataType)

        ' Switches to the alternate bank pair only when the type has one and selection 1 is
        ' active; any other writedmap value keeps the primary banks.
        If Not Appsetting.MAP_BANK_1(childFrm.dataType) = 0 And childFrm.writedmap = 1 Then
            mapStartBank = Appsetting.MAP_BANK_1(childFrm.dataType)
            mapStartBankH = Appsetting.MAP_BANK_1H(childFrm.dataType)
        End If

        ' Each request reads a bank and the one &H400 above it. The index arithmetic below expects
        ' the primary pair at offsets 0 to &H7FF and the high pair from &H800 (2048).
        If Appsetting.SPDCOLUM(childFrm.dataType) > 32 Then
            If readdata(My.Resources.Resources.title_data_verify, New Integer() {mapStartBank, mapStartBank + &H400, mapStartBankH, mapStartBankH + &H400}) = False Then Return False
        Else
            If readdata(My.Resources.Resources.title_data_verify, New Integer() {mapStartBank, mapStartBank + &H400}) = False Then Return False
        End If

        ' Collects the OK lines that are shown above any error or warning text.
        Dim infoTitle As String = ""
        '########################################################################
        'Compare the data
        '########################################################################
        For i = 0 To Appsetting.SPDCOLUM(childFrm.dataType) - 1
            Dim j As Integer

            ' Rows 0 to 20 are throttle steps of 5%, so j = 20 is 100%.
            For j = 0 To 20
                If i < 32 Then
                    ' Each cell is a big-endian word, stored row by row with 32 columns per row.
                    ' For i = 3 and j = 2, the bytes are at (2*32+3)*2 = 134 and 135.
                    readMapData = readTemp((j * 32 + i) * 2 + 0) * 256 + readTemp((j * 32 + i) * 2 + 1)
                Else
                    ' Columns 32 and above use the same layout shifted by 2048, so column 33 at j
                    ' = 0 reads bytes 2050 and 2051.
                    readMapData = readTemp((j * 32 + (i - 32)) * 2 + 0 + 2048) * 256 + readTemp((j * 32 + (i - 32)) * 2 + 1 + 2048)
                End If

                If Appsetting.MAP_SIGNFLAG(childFrm.dataType) Then
                    ' Two's-complement conversion for signed maps: &HFF38 (65336) becomes -200.
                    If readMapData >= &H8000 Then
                        readMapData = readMapData - &H10000
                    End If
                End If

                ' Scales to the displayed unit; with a point adjust of 10, -200 becomes -20.
                readMapData = readMapData / Appsetting.MAP_POINTADJUST(childFrm.dataType)

                ' A decoded value outside the model's allowed range is reported before any grid
                ' comparison, and it stops the map check.
                If readMapData > ModelSetting.VALUE_MAX(childFrm.dataType) Or readMapData < ModelSetting.VALUE_MIN(childFrm.dataType) Then
                    MAPerrorStr = MAPerrorStr + vbLf + "Data Value: Th=" + CStr(j * 5) + "% Rpm=" + CStr(i * Appsetting.SPDRESOLUTION(childFrm.dataType)) + " Read=" & readMapData

                    ' Exit For leaves only the row loop. The test after the loop ends the column
                    ' loop, so only the first faulty cell is reported.
                    Exit For
                End If

                'Check map data
                Dim mapData As Decimal = CDec(childFrm.DataGridViewUserControl1(i, 20 - j).Value)

                ' The grid stores rows top-down, so throttle step j is compared with row 20 - j,
                ' and Th 0% is the bottom row.
                If mapData <> readMapData Then
                    MAPerrorStr = MAPerrorStr + vbLf + "Map Data: Th=" + CStr(j * 5) + "% Rpm=" + CStr(i * Appsetting.SPDRESOLUTION(childFrm.dataType)) + " Data=" + CStr(mapData) + " Read=" & readMapData

                    Exit For
                End If

            Next

            If MAPerrorStr <> "" Then
                Exit For
            End If
        Next

        ' Map OK is shown only when no map cell failed.
        If MAPerrorStr = "" Then
            infoTitle = "Map Data: OK"
        End If
        '########################################################################
        'SubForm data verify
        '########################################################################
        If ModelSetting.SUBFORM_FLAG(childFrm.dataType) Then
            ' The first sub-table sits right after the 21 map rows (21*32*2 = 1344 = &H540).
            ' Entries above 31 again lie in the high half at +&H800.
            For i = 0 To Appsetting.SUBFORM_COLUM(childFrm.dataType) - 1
                Dim subFormData As Decimal
                If i < 32 Then
                    subFormData = readTemp(i * 2 + &H540S) * 256 + readTemp(i * 2 + &H540S + 1)
                Else
                    subFormData = readTemp((i - 32) * 2 + &H540S + &H800S) * 256 + readTemp((i - 32) * 2 + &H540S + 1 + &H800S)
                End If

                ' Sign conversion for this table follows the map's sign flag.
                If Appsetting.MAP_SIGNFLAG(childFrm.dataType) Then
                    If subFormData >= &H8000 Then
                        subFormData = subFormData - &H10000
                    End If
                End If

                ' After scaling, the value is rounded to the complement resolution with CInt,
                ' which rounds halves to even. For example, raw 1234 with adjust 100 and
                ' complement 10 gives 12.34, then 123, then 12.3.
                subFormData = subFormData / Appsetting.SUBFORM_POINTADJUST(childFrm.dataType)
                'For High Resolution
                subFormData = CInt(subFormData * Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(childFrm.dataType)) / Appsetting.SUBFORM_POINTADJUST_COMPLEMENT(childFrm.dataType)

                Dim subTempData As Decimal = CDec(childFrm.subdata(i))

                ' A sub-table mismatch is appended to MAPerrorStr, so it is reported as an error
                ' like a map mismatch, and only the first one is kept.
                If Not subTempData = subFormData Then
                    ' Resolutions above 10 label the position as RPM with no offset. Otherwise the
                    ' label is X = i * resolution + XMIN, because + binds tighter than &.
                    If Appsetting.SUBFORM_RESOLUTION(childFrm.dataType) > 10 Then
                        MAPerrorStr = MAPerrorStr + vbLf & Appsetting.SUBFORM_TITLE(childFrm.dataType) & ": RPM=" & i * Appsetting.SUBFORM_RESOLUTION(childFrm.dataType) & " Data=" & subTempData & " Read=" & subFormData
                        Exit For
                    End If
                    MAPerrorStr = MAPerrorStr + vbLf & Appsetting.SUBFORM_TITLE(childFrm.dataType) & ": X=" & i * Appsetting.SUBFORM_RESOLUTION(childFrm.dataType) + Appsetting.SUBFORM_XMIN(childFrm.dataType) & " Data=" & subTempData & " Read=" & subFormData
                    Exit For
                End If
            Next

            ' The OK line is added only while MAPerrorStr is empty, so a failed map hides this
            ' table's OK line even when this table matched.
            If MAPerrorStr = "" Then
                infoTitle = infoTitle + vbLf & Appsetting.SUBFORM_TITLE(childFrm.dataType) & ": OK"
            End If
        End If
        '########################################################################
        'SubForm2 data verify
        '########################################################################
        If ModelSetting.SUBFORM2_FLAG(childFrm.dataType) Then
            For i = 0 To Appsetting.SUBFORM2_COLUM(childFrm.dataType) - 1
                Dim subFormData As Decimal
                If i < 32 Then
                    ' The second sub-table starts at &H580, 32 words (64 bytes) after the first.
                    subFormData = readTemp(i * 2 + &H580S) * 256 + readTemp(i * 2 + &H580S + 1)
                Else
                    subFormData = readTemp((i - 32) * 2 + &H580S + &H800S) * 256 + readTemp((i - 32) * 2 + &H580S + 1 + &H800S)
                End If
                
                ' Here values at or above &H8000 are treated as negative regardless of
                ' MAP_SIGNFLAG.
                If subFormData >= &H8000 Then
                    subFormData = subFormData - &H10000
                End If

                subFormData = subFormData / Appsetting.SUBFORM2_POINTADJUST(childFrm.dataType)
                'For High Resolution
                subFormData = CInt(subFormData * Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(childFrm.dataType)) / Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(childFrm.dataType)

                Dim subTempData As Decimal = CDec(childFrm.subdata2(i))

                If Not subTempData = subFormData Then
                    MAPerrorStr = MAPerrorStr + vbLf & Appsetting.SUBFORM2_TITLE(childFrm.dataType) & ": X=" & i * Appsetting.SUBFORM2_RESOLUTION(childFrm.dataType) + Appsetting.SUBFORM2_XMIN(childFrm.dataType) & " Data=" & subTempData & " Read=" & subFormData
                    Exit For
                End If
            Next

            If MAPerrorStr = "" Then
                infoTitle = infoTitle + vbLf & Appsetting.SUBFORM2_TITLE(childFrm.dataType) & ": OK"
            End If
        End If
        '########################################################################
        'SubForm3 data verify
        '########################################################################
        If ModelSetting.SUBFORM3_FLAG(childFrm.dataType) Then
            For i = 0 To Appsetting.SUBFORM3_COLUM(childFrm.dataType) - 1
                Dim subFormData As Decimal
                If i < 32 Then
                    ' The third sub-table starts at &H5C0, 64 bytes after the second. It is scaled
                    ' but not rounded to a complement resolution.
                    subFormData = readTemp(i * 2 + &H5C0S) * 256 + readTemp(i * 2 + &H5C0S + 1)
                Else
                    subFormData = readTemp((i - 32) * 2 + &H5C0S + &H800S) * 256 + readTemp((i - 32) * 2 + &H5C0S + 1 + &H800S)
                End If

                If subFormData >= &H8000 Then
                    subFormData = subFormData - &H10000
                End If

                subFormData = subFormData / Appsetting.SUBFORM3_POINTADJUST(childFrm.dataType)

                Dim subTempData As Decimal = CDec(childFrm.subdata3(i))

                If Not subTempData = subFormData Then
                    ' Positions are labelled POINT = i * resolution + XMIN.
                    MAPerrorStr = MAPerrorStr + vbLf & Appsetting.SUBFORM3_TITLE(childFrm.dataType) & ": POINT=" & i * Appsetting.SUBFORM3_RESOLUTION(childFrm.dataType) + Appsetting.SUBFORM3_XMIN(childFrm.dataType) & " Data=" & subTempData & " Read=" & subFormData

                    Exit For
                End If
            Next

            If MAPerrorStr = "" Then
                infoTitle = infoTitle + vbLf & Appsetting.SUBFORM3_TITLE(childFrm.dataType) & ": OK"
            End If
        End If
        '########################################################################
        'Version Check
        '########################################################################
        readString = Me.ByteToString(&H600S, 32).TrimEnd(Chr(0), Chr(32))

        ' Metadata text starts at &H600, after the third sub-table. Trailing NUL and space padding
        ' is trimmed before comparing, and differences go to subErrorStr, so they give only a
        ' warning.
        If Not childFrm.version = readString Then
            subErrorStr = subErrorStr + vbLf + "Version: Data=" + childFrm.version + " Read=" + readString
        Else
            infoTitle = infoTitle + vbLf + "Version: OK"
        End If
        '########################################################################
        'Model Check
        '########################################################################
        readString = Me.ByteToString(&H620S, 32).TrimEnd(Chr(0), Chr(32))

        ' The model text is 32 bytes at &H620.
        If Not childFrm.model = readString Then
            subErrorStr = subErrorStr + vbLf + "Model: Data=" + childFrm.model + " Read=" + readString
        Else
            infoTitle = infoTitle + vbLf + "Model: OK"
        End If
        '########################################################################
        'Date write Check
        '########################################################################
        readString = Me.ByteToString(&H640S, 32).TrimEnd(Chr(0), Chr(32))
        ' The write date is 32 bytes at &H640 and is compared as text exactly as stored.
        If Not childFrm.writedate = readString Then
            subErrorStr = subErrorStr + vbLf + "Write Date: Data=" + childFrm.writedate + " Read=" + readString
        Else
            infoTitle = infoTitle + vbLf + "Write Date: OK"
        End If
        '########################################################################
        'Data type Check
        '########################################################################
        readString = Me.ByteToString(&H660S, 32).TrimEnd(Chr(0), Chr(32))
        ' The data type is checked against the constant for the form's type, not against a value
        ' held on the form.
        If Appsetting.DATATYPE_CONST(childFrm.dataType) <> readString Then
            subErrorStr = subErrorStr + vbLf + "Data type: Data=" & Appsetting.DATATYPE_CONST(childFrm.dataType) & " Read=" & readString
        Else
            infoTitle = infoTitle + vbLf + "Data type: OK"
        End If
        '########################################################################
        'File name Check
        '########################################################################
        readString = Me.ByteToString(&H680S, 128).TrimEnd(Chr(0), Chr(32))
        ' The file name occupies 128 bytes at &H680 and the comment 256 bytes at &H700, which
        ' fills the area up to &H800.
        If Not childFrm.filename = readString Then
            subErrorStr = subErrorStr + vbLf + "File Name: Data=" + childFrm.filename + " Read=" + readString
        Else
            infoTitle = infoTitle + vbLf + "File Name: OK"
        End If
        '########################################################################
        'Comment Check
        '########################################################################
        readString = Me.ByteToString(&H700S, 256).TrimEnd(Chr(0), Chr(32))
        If Not childFrm.comment = readString Then
            subErrorStr = subErrorStr + vbLf + "Comment: Data=" + childFrm.comment + " Read=" + readString
        Else
            infoTitle = infoTitle + vbLf + "Comment: OK"
        End If

        ' Map and sub-table failures produce an error box, and metadata-only differences produce a
        ' warning. With no differences, the message depends on whether this verify followed a
        ' write.
        If Not MAPerrorStr = "" And Not subErrorStr = "" Then
            MessageBox.Show(infoTitle + vbLf + vbLf + My.Resources.Resources.data_verify_error + MAPerrorStr + subErrorStr, My.Resources.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Not MAPerrorStr = "" Then
            MessageBox.Show(infoTitle + vbLf + vbLf + My.Resources.Resources.data_verify_error + MAPerrorStr, My.Resources.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Not subErrorStr = "" Then
            MessageBox.Show(infoTitle + vbLf + vbLf + My.Resources.Resources.data_verify_warn + subErrorStr, My.Resources.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf writeafterverify Then
            MessageBox.Show(My.Resources.Resources.data_write_complete, My.Resources.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show(My.Resources.Resources.data_verify_complete, My.Resources.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


        ' True means the reads finished; mismatches are reported only to the user, not to the
        ' caller.
        Return True
    End Function

#End Region

End Class
