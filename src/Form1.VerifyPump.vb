' Reads accelerator-pump and enrichment settings back from the ECU over the serial link, compares
' them with expected values and shows the result in one message box. VerifyPumpData takes the
' expected values from a pumpForm, and pumpForm_Verify takes them as arguments. Both connect if
' needed and pick PUMP_BANK or PUMP_BANK1 by map number. After readdata succeeds, each decodes
' big-endian 16-bit words and fixed-width text slots from readTemp. Differences in switches or
' tables are reported as errors and text-field differences as warnings. Once the read has
' succeeded, either function returns True whether or not anything matched.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only on a failed connection, a cancelled map dialog or a failed read. When
    ''' writeafterverify is True, the setting-bank read and map dialog are skipped, so
    ''' childFrm.writedmap is used as the caller left it; the flag also chooses between the
    ''' write-complete and verify-complete messages.
    ''' </summary>
    Public Function VerifyPumpData(ByVal childFrm As pumpForm, ByVal writeafterverify As Boolean) As Boolean
        'If the serial communication is not connected then try to connect
        If ConnectToolStripMenuItem.Checked = False Then
            ' Connect reports success only through the menu item's Checked state, which is why the
            ' state is tested again right after the call.
            Call Connect()
            'If serial communication fails the return false
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If
        If Not writeafterverify Then
            'Read the pump data from ECU
            If readdata(My.Resources.title_setting_read, SETTING_BANK) = False Then
                Return False
            End If
            'Setup for Pump map selection
            Dim pumpsetting As Integer = readTemp(16) * 256 + readTemp(17)
            'Check if Pump map A-B separate
            If (pumpsetting And 1) Then
                Dim mCheck As New MapSelectForm
                mCheck.mapname = PUMP_NAME
                mCheck.check = childFrm.writedmap
                'Select map form appear
                If mCheck.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    'Set the pump map to be wrote to ECU
                    childFrm.writedmap = mCheck.result
                Else
                    ' The dialog is disposed on both paths; on cancel, writedmap keeps its
                    ' previous value and nothing more is read.
                    mCheck.Dispose()
                    Return False
                End If
                mCheck.Dispose()
            Else
                ' With a single shared map, map 0 and its bank are always verified.
                childFrm.writedmap = 0
            End If
        End If
        '-----------------------------------------------------
        Dim PumpBank As Integer = PUMP_BANK
        ' Only writedmap = 1 selects PUMP_BANK1; 0 or any other value reads PUMP_BANK.
        If childFrm.writedmap = 1 Then
            PumpBank = PUMP_BANK1
        End If
        If readdata(My.Resources.title_data_verify, PumpBank) = False Then
            Return False
        End If
        Dim Switch As Decimal
        Dim datadifferent, verify, readString As String
        Dim verifyok As String
        datadifferent = ""
        verify = ""
        verifyok = ""
        ' Bytes 0 and 1 hold the pump switch; only a read of exactly 0 or 1 can match, so a value
        ' such as 2 is reported whatever the form's switch is.
        Switch = readTemp(0) * 256 + readTemp(1)
        If (Switch = 1 And childFrm.accelpumpSwitch = True) Or (Switch = 0 And childFrm.accelpumpSwitch = False) Then

        Else
            datadifferent = datadifferent & vbLf & "Pump Switch Read = " & Switch
        End If
        ' Bytes 2 and 3 are scaled by 1/1000, so a raw word of 1500 is compared as 1.5 against
        ' accelpumpBetween.
        Switch = (readTemp(2) * 256 + readTemp(3)) / 1000
        If (Switch = childFrm.accelpumpBetween) Then

        Else
            datadifferent = datadifferent & vbLf & "Pump Switch Read = " & Switch
        End If
        ' Bytes 4 and 5 are not checked; the enrichment switch is the word at bytes 6 and 7.
        Switch = readTemp(6) * 256 + readTemp(7)
        If (Switch = 1 And childFrm.enrichSwitch = True) Or (Switch = 0 And childFrm.enrichSwitch = False) Then

        Else
            datadifferent = datadifferent & vbLf & "Enrich Switch Read = " & Switch
        End If
        Dim i, j As Integer
        Dim pump As Decimal
        For j = 0 To 1
            'check pump map number A-B
            For i = 0 To 15
                ' Each map holds 16 words starting at byte 32, so map 0 spans bytes 32 to 63 and
                ' map 1 spans 64 to 95; map 1, rpm 3 gives (16 + 3) * 2 + 32 = 70, that is bytes
                ' 70 and 71.
                pump = readTemp((j * 16 + i) * 2 + 32) * 256 + readTemp((j * 16 + i) * 2 + 33)
                If j = 1 Then
                    'check pump map number B
                End If
                ' The range limits are looked up per map; a value outside them is reported with
                ' the read value only, since comparing it with the form would add nothing.
                If pump > PUMPFORM_Y_MAX(j) Or pump < PUMPFORM_Y_MIN(j) Then
                    datadifferent = datadifferent & vbLf & "Data: Map =" & j & " Rpm=" & i & " Read=" & pump
                    ' Leaving the inner loop at the first bad point, together with the outer check
                    ' below, keeps the pump report to one entry.
                    Exit For
                Else
                    If childFrm.pumpdata(j, i) <> pump Then
                        datadifferent = datadifferent & vbLf & "Data: Map =" & j & " Rpm=" & i & " Data=" & childFrm.pumpdata(j, i) & " Read=" & pump
                        Exit For
                    End If
                End If
            Next
            If datadifferent <> "" Then
                Exit For
            End If
        Next
        Dim adjust As Decimal
        For i = 0 To ENRICH_COLUM - 1 'v1.8
            ' The enrichment table starts at byte 256 with one word per column, so column 1 is
            ' bytes 258 and 259; the word is divided by ENRICH_POINTADJUST_ENIGMA before the range
            ' check and comparison.
            adjust = readTemp(i * 2 + 256) * 256 + readTemp(i * 2 + 257)
            adjust = adjust / ENRICH_POINTADJUST_ENIGMA
            If adjust > ENRICHFORM_Y_MAX Or adjust < ENRICHFORM_Y_MIN Then
                datadifferent = datadifferent & vbLf & "Enrich Data: Open=" & i & " Read=" & adjust & " data error"
                ' As with the pump map, only the first bad or differing column is reported.
                Exit For
            Else
                If childFrm.enrichdata(i) <> adjust Then
                    datadifferent = datadifferent & vbLf & "Enrich Data: Open=" & i & " Data=" & childFrm.enrichdata(i) & " Read=" & adjust
                    Exit For
                End If
            End If
        Next
        ' "Data: OK" appears only when the switches, pump map and enrichment table all matched.
        If datadifferent = "" Then
            verifyok = "Data: OK"
        End If
        ' The text fields are fixed slots: version at 512, model 544, write date 576 and data type
        ' 608 (32 bytes each), file name at 640 (128 bytes) and comment at 768 (256 bytes).
        ' Trailing NUL and space padding is trimmed before the exact comparison.
        readString = ByteToString(512, 32).TrimEnd(Chr(0), " ")
        If childFrm.version <> readString Then
            verify = verify & vbLf & "Version: Data=" & childFrm.version & " Read=" & readString
        Else
            verifyok = verifyok & vbLf & "Version: OK"
        End If

        readString = ByteToString(544, 32).TrimEnd(Chr(0), " ") 'v1.13m
        If childFrm.model <> readString Then 'v1.13m
            verify = verify & vbLf & "Model: Data=" & childFrm.model & " Read=" & readString 'v1.13m
        Else 'v1.13m
            verifyok = verifyok & vbLf & "Model: OK" 'v1.13m
        End If 'v1.13m

        readString = ByteToString(576, 32).TrimEnd(Chr(0), " ")

        If childFrm.writedate <> readString Then
            verify = verify & vbLf & "Write Date: Data=" & childFrm.writedate & " Read=" & readString
        Else
            verifyok = verifyok & vbLf & "Write Date: OK"
        End If
        readString = ByteToString(608, 32).TrimEnd(Chr(0), " ")
        ' The data type is checked against the fixed tag ACCELPUMP rather than a value held by the
        ' form.
        If "ACCELPUMP" <> readString Then
            verify = verify & vbLf & "Data type: Data=ACCELPUMP Read=" & readString
        Else 'v1.13d
            verifyok = verifyok & vbLf & "Data type: OK"
        End If
        readString = ByteToString(640, 128).TrimEnd(Chr(0), " ") 'v1.8
        If childFrm.filename <> readString Then 'v1.8
            verify = verify & vbLf & "File Name: Data=" & childFrm.filename & " Read=" & readString 'v1.8
        Else 'v1.8
            verifyok = verifyok & vbLf & "File Name: OK" 'v1.8
        End If 'v1.8
        readString = ByteToString(768, 256).TrimEnd(Chr(0), " ") 'v1.13b
        If childFrm.comment <> readString Then 'v1.13b
            verify = verify & vbLf & "Comment: Data=" & childFrm.comment & " Read=" & readString 'v1.13b
        Else 'v1.13b
            verifyok = verifyok & vbLf & "Comment: OK" 'v1.13b
        End If

        ' Numeric differences take priority and give an error box that also lists any text
        ' differences; text differences alone give a warning; the information box appears only
        ' when everything matched.
        If datadifferent <> "" And verify <> "" Then
            MessageBox.Show(verifyok & vbLf & vbLf & My.Resources.data_verify_error & datadifferent & verify, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf datadifferent <> "" Then
            MessageBox.Show(verifyok & vbLf & vbLf & My.Resources.data_verify_error & datadifferent, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf verify <> "" Then
            MessageBox.Show(verifyok & vbLf & vbLf & My.Resources.data_verify_warn & verify, My.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else 'v1.13d
            If writeafterverify Then
                MessageBox.Show(My.Resources.data_write_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(My.Resources.data_verify_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ' True here means the read and comparison ran, not that the ECU data matched.
        Return True
    End Function

    ''' <summary>
    ''' Performs the same checks as VerifyPumpData, but the expected values come from arguments:
    ''' pumpdata is indexed (map, rpm) over 2 by 16 and enrichdata by column. The map is chosen by
    ''' the caller instead of being read from the setting bank. batch skips the write-date
    ''' comparison and the success message. datatype, fullpathname and savedate are not read here.
    ''' </summary>
    Public Function pumpForm_Verify(ByVal pumpdata As Array, ByVal enrichdata As Array, ByVal [switch] As Boolean, ByVal between As Decimal, ByVal enrichSwitch As Boolean, ByVal datatype As String, _
                              ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String, ByVal map As Integer, Optional ByVal writeafterverify As Boolean = False, Optional ByVal batch As Boolean = False) As Boolean 'v1.8 v1.10a v1.13b v1.13m
        ' Values above 1 fall back to map 0; a negative value is left as is but still reads
        ' PUMP_BANK, because only 1 selects PUMP_BANK1.
        If map > 1 Then
            map = 0
        End If
        'If the serial communication is not connected then try to connect
        If ConnectToolStripMenuItem.Checked = False Then
            Call Connect()
            'If serial communication fails the return false
            If ConnectToolStripMenuItem.Checked = False Then
                Return False
            End If
        End If
        Dim PumpBank As Integer = PUMP_BANK
        If map = 1 Then
            PumpBank = PUMP_BANK1
        End If
        ' The read title is prefixed with ENRICH_NAME, as are all the messages below.
        If readdata(ENRICH_NAME & My.Resources.title_data_verify, PumpBank) = False Then 'v1.10g
            Return False
        End If
        Dim readSwitch As Decimal
        Dim datadifferent, verify, readString As String
        Dim verifyok As String
        datadifferent = ""
        verify = ""
        verifyok = ""
        readSwitch = readTemp(0) * 256 + readTemp(1)
        ' The byte layout and comparison rules from here to the text fields match VerifyPumpData,
        ' so a change to the layout has to be made in both functions.
        If (readSwitch = 1 And [switch] = True) Or (readSwitch = 0 And [switch] = False) Then

        Else
            datadifferent = datadifferent & vbLf & "Pump Switch Read = " & readSwitch
        End If
        readSwitch = (readTemp(2) * 256 + readTemp(3)) / 1000
        If (readSwitch = between) Then

        Else
            datadifferent = datadifferent & vbLf & "Pump Switch Read = " & readSwitch
        End If
        readSwitch = readTemp(6) * 256 + readTemp(7)
        If (readSwitch = 1 And enrichSwitch = True) Or (readSwitch = 0 And enrichSwitch = False) Then

        Else
            datadifferent = datadifferent & vbLf & "Enrich Switch Read = " & readSwitch
        End If
        Dim i, j As Integer
        Dim pump As Decimal
        For j = 0 To 1
            'check pump map number A-B
            For i = 0 To 15
                ' Same indexing as above: for map 0, rpm 15 the word is at (0 + 15) * 2 + 32 = 62,
                ' bytes 62 and 63.
                pump = readTemp((j * 16 + i) * 2 + 32) * 256 + readTemp((j * 16 + i) * 2 + 33)
                If j = 1 Then
                    'check pump map number B
                End If
                If pump > PUMPFORM_Y_MAX(j) Or pump < PUMPFORM_Y_MIN(j) Then
                    datadifferent = datadifferent & vbLf & "Data: Map =" & j & " Rpm=" & i & " Read=" & pump
                    Exit For
                Else
                    If pumpdata(j, i) <> pump Then
                        datadifferent = datadifferent & vbLf & "Data: Map =" & j & " Rpm=" & i & " Data=" & pumpdata(j, i) & " Read=" & pump
                        Exit For
                    End If
                End If
            Next
            If datadifferent <> "" Then
                Exit For
            End If
        Next
        Dim adjust As Decimal
        For i = 0 To ENRICH_COLUM - 1 'v1.8
            adjust = readTemp(i * 2 + 256) * 256 + readTemp(i * 2 + 257)
            ' Raw enrichment words are divided by ENRICH_POINTADJUST_ENIGMA before comparison, so
            ' enrichdata must hold the scaled values, not the raw words.
            adjust = adjust / ENRICH_POINTADJUST_ENIGMA
            If adjust > ENRICHFORM_Y_MAX Or adjust < ENRICHFORM_Y_MIN Then
                datadifferent = datadifferent & vbLf & "Enrich Data: Open=" & i & " Read=" & adjust & " data error"
                Exit For
            Else
                If enrichdata(i) <> adjust Then
                    datadifferent = datadifferent & vbLf & "Enrich Data: Open=" & i & " Data=" & enrichdata(i) & " Read=" & adjust
                    Exit For
                End If
            End If
        Next
        If datadifferent = "" Then
            verifyok = "Data: OK"
        End If
        readString = ByteToString(512, 32).TrimEnd(Chr(0), " ")
        If version <> readString Then
            verify = verify & vbLf & "Version: Data=" & version & " Read=" & readString
        Else
            verifyok = verifyok & vbLf & "Version: OK"
        End If

        readString = ByteToString(544, 32).TrimEnd(Chr(0), " ") 'v1.13m
        If model <> readString Then 'v1.13m
            verify = verify & vbLf & "Model: Data=" & model & " Read=" & readString 'v1.13m
        Else 'v1.13m
            verifyok = verifyok & vbLf & "Model: OK" 'v1.13m
        End If 'v1.13m

        readString = ByteToString(576, 32).TrimEnd(Chr(0), " ")
        ' In batch mode the write date is counted OK whatever was read.
        If writedate <> readString And Not batch Then
            verify = verify & vbLf & "Write Date: Data=" & writedate & " Read=" & readString 'v1.13n
        Else
            verifyok = verifyok & vbLf & "Write Date: OK"
        End If
        readString = ByteToString(608, 32).TrimEnd(Chr(0), " ")
        If "ACCELPUMP" <> readString Then
            verify = verify & vbLf & "Data type: Data=ACCELPUMP Read=" & readString
        Else 'v1.13d
            verifyok = verifyok & vbLf & "Data type: OK"
        End If
        readString = ByteToString(640, 128).TrimEnd(Chr(0), " ") 'v1.8
        If filename <> readString Then 'v1.8
            verify = verify & vbLf & "File Name: Data=" & filename & " Read=" & readString 'v1.8
        Else 'v1.8
            verifyok = verifyok & vbLf & "File Name: OK" 'v1.8
        End If 'v1.8
        readString = ByteToString(768, 256).TrimEnd(Chr(0), " ") 'v1.13b
        If comment <> readString Then 'v1.13b
            verify = verify & vbLf & "Comment: Data=" & comment & " Read=" & readString 'v1.13b
        Else 'v1.13b
            verifyok = verifyok & vbLf & "Comment: OK" 'v1.13b
        End If

        ' The box, its icon and the error-versus-warning ranking follow the same order as in
        ' VerifyPumpData.
        If datadifferent <> "" And verify <> "" Then
            MessageBox.Show(ENRICH_NAME & vbLf & verifyok & vbLf & vbLf & My.Resources.data_verify_error & datadifferent & verify, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error) 'v1.10g
        ElseIf datadifferent <> "" Then
            MessageBox.Show(ENRICH_NAME & vbLf & verifyok & vbLf & vbLf & My.Resources.data_verify_error & datadifferent, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error) 'v1.10g
        ElseIf verify <> "" Then
            MessageBox.Show(ENRICH_NAME & vbLf & verifyok & vbLf & vbLf & My.Resources.data_verify_warn & verify, My.Resources.messagebox_warning, MessageBoxButtons.OK, MessageBoxIcon.Warning) 'v1.10g
        Else
            ' In batch mode a full match shows no message at all, while mismatches are still
            ' shown.
            If Not batch Then
                If writeafterverify Then
                    MessageBox.Show(My.Resources.data_write_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(My.Resources.data_verify_complete, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If

        ' As above, True reports a completed read and comparison, not a match.
        Return True
    End Function

End Class
