' Sends tuning data and mode commands to the unit over a serial handle, polls its live status on a
' timer, and handles several menu items. writedata and writeMode build one ASCII command at a time
' in the shared wDATA and dLen, then call write_read_comm, which sends it and leaves the reply in
' rDATA, rLen and bRet for the caller to check against the expected echo. commUse is held for a
' whole operation so Timer1_Tick stops polling, while commBusy is held only for a single exchange.
' Every sender waits for commBusy to clear before it overwrites wDATA.
Imports System.Text
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Temperature unit menu items; tempmode checks exactly one of them to match
    ''' My.Settings.unitTemperature.
    ''' </summary>
    Friend WithEvents CelsiusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FahrenheitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private panelform As StatusPanelForm
    ''' <summary>
    ''' Panel geometry that the layout reset menu puts the status panel back to.
    ''' </summary>
    Public panelform_x As Integer
    Public panelform_y As Integer
    Public panelform_w As Integer
    Public panelform_h As Integer

    ''' <summary>
    ''' Latest decoded status values, written by Timer1_Tick on each successful poll; they keep
    ''' their last value while polling is paused.
    ''' </summary>
    Public nowstatus As Integer
    Public revlimit As Integer
    Public nowrpm As Integer
    Public nowtps As Integer
    Public nowtemp As Integer
    Public nowkion As Integer
    Public nowECUInjecterOn As Integer
    Public nowECUIgniter As Integer
    Public nowECUDwell As Integer
    Public nowVolt As Integer
    Public nowRate As Integer

    ''' <summary>
    ''' Sends every listed bank as 64 blocks of 16 bytes taken from readTemp, then commits the bank
    ''' with a "w" command. It stops at the first error, timeout or Abort, showing a message, and
    ''' returns True only if every block and every bank commit was acknowledged.
    ''' </summary>
    Public Function writedata(ByVal formtitle As String, ByVal ParamArray banks As Integer()) ' data bytes

        Dim flag As Boolean = True
        Dim timeout As Integer
        Dim banksWhileCnt As Integer = 0
        Dim readvalue As Byte

        ' Holding commUse for the whole transfer stops Timer1_Tick from slipping status polls in
        ' between blocks.
        commUse = True
        Application.UseWaitCursor = True

        ProgDialog.Label2.Text = formtitle + My.Resources.title_data_ing
        ProgDialog.ProgressBar1.Minimum = 0
        ' Example: two banks give a maximum of 2048.
        ProgDialog.ProgressBar1.Maximum = 1024 * banks.Count() ' Size Data
        ProgDialog.ProgressBar1.Value = 0
        Me.AddOwnedForm(ProgDialog)
        ProgDialog.Show()

        For Each bank As Integer In banks
            For ad As Integer = 0 To 1023 Step 16
                timeout = 0
                ' Waits at most COMM_TIMEOUT sleeps of about 1 ms each for any exchange still in
                ' flight.
                Do While commBusy And (timeout < COMM_TIMEOUT)
                    timeout += 1
                    Thread.Sleep(1)
                Loop
                If commBusy = True Then
                    MessageBox.Show(My.Resources.comm_err_timeout, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If

                ' progress
                ProgDialog.ProgressBar1.Value = banksWhileCnt * 1024 + ad   'progress
                ' Example: in the second of two banks at ad 512, the value is 1536 of 2048, so the
                ' label shows 75%.
                ProgDialog.Label1.Text = Int(ProgDialog.ProgressBar1.Value * 100 / ProgDialog.ProgressBar1.Maximum) & "%"    '%表示
                ProgDialog.Update()
                ' Lets the Abort button's click reach the dialog between blocks.
                Application.DoEvents()
                If ProgDialog.DialogResult = DialogResult.Abort Then
                    MessageBox.Show(formtitle + " " + My.Resources.title_data_abort, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    flag = False
                    Exit For
                End If

                ' Example: socket 1, ad &H30 gives "b01:0030:10:" followed by 32 hex digits of
                ' data, 44 characters in all. Hex gives upper-case digits, which the echo check
                ' below compares against.
                wDATA = "b" + socketNo.ToString("D2") + ":" + Strings.Right("000" + Hex(ad), 4) + ":"        'channel,4byte-address
                Dim buffsize As Integer = 16
                wDATA = wDATA + Strings.Right("0" + Hex(buffsize), 2) + ":"     'Length 2Byte

                Dim checksum As Integer
                For j As Integer = 0 To (buffsize - 1)
                    ' readTemp holds the banks back to back, 1024 bytes each, in the order of the
                    ' banks array. banksWhileCnt counts banks sent so far, not the bank address.
                    ' readTemp must therefore hold at least 1024 * banks.Count() bytes.
                    readvalue = readTemp(ad + j + 1024 * banksWhileCnt)
                    wDATA = wDATA + Strings.Right("0" + Hex(readvalue), 2)
                Next
                ' The checksum is the sum of the ASCII codes of the whole command, header
                ' included. Only its low 16 bits are compared with the reply.
                checksum = 0
                For j As Integer = 0 To (wDATA.Length - 1)
                    checksum = checksum + Asc(wDATA(j))
                Next j
                dLen = Len(wDATA)

                ' A good reply is 10 bytes.
                If write_read_comm(10) = False Then
                    flag = False
                    Exit For
                End If

                ' 通信バッファチェック
                If bRet = False Then
                    MessageBox.Show(My.Resources.comm_failure_length + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If

                ' Error replies are checked before the length, so "E1" and "E2" get their own
                ' messages rather than a length failure.
                If rDATA(0) = Asc("E") And rDATA(1) = Asc("1") Then
                    MessageBox.Show(String.Format(My.Resources.comm_socket_used, "Semi-Full"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
                If rDATA(0) = Asc("E") And rDATA(1) = Asc("2") Then
                    MessageBox.Show(My.Resources.comm_failure_send + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For

                End If

                If rLen <> 10 Then
                    MessageBox.Show(My.Resources.comm_failure_length + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
                ' The expected reply is "B", the same four-digit address, ":", then four hex
                ' digits of checksum, e.g. "B0030:1A2B".
                If (rDATA(0) <> Asc("B") Or (Chr(rDATA(1)) + Chr(rDATA(2)) + Chr(rDATA(3)) + Chr(rDATA(4)) <> Strings.Right("000" + Hex(ad), 4)) Or rDATA(5) <> Asc(":")) Then
                    MessageBox.Show(My.Resources.comm_failure_format + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
                If ((checksum And &HFFFF) <> Convert.ToInt32(Chr(rDATA(6)) + Chr(rDATA(7)) + Chr(rDATA(8)) + Chr(rDATA(9)), 16)) Then
                    MessageBox.Show(My.Resources.comm_failure_checksum + Chr(10) + "CHECKSUM:" & checksum & Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
                ' Any failure above has already left the loop, so this line is reached only while
                ' flag is True.
                If flag = False Then Exit For
            Next
            ' A bank is committed only after all 64 of its blocks were acknowledged. An abort or
            ' error skips the "w" command for that bank.
            If flag = True Then
                timeout = 0
                Do While commBusy And (timeout < COMM_TIMEOUT)
                    timeout += 1
                    Thread.Sleep(1)
                Loop
                If commBusy = True Then
                    MessageBox.Show(My.Resources.comm_err_timeout, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If

                ' bank address
                wDATA = "w" + socketNo.ToString("D2") + ":" + Strings.Right("000" + Hex(bank), 4) 'channel,2byte-bank
                dLen = Len(wDATA)

                If write_read_comm(6) = False Then
                    flag = False
                    Exit For
                End If

                ' 通信バッファチェック
                If bRet = False Or rLen <> 6 Then
                    MessageBox.Show(My.Resources.comm_failure_length + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
                If (rDATA(0) = Asc("E") And rDATA(1) = Asc("1")) Then
                    MessageBox.Show(String.Format(My.Resources.comm_socket_used, "Semi-Full"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
                ' A "W2400" reply only shows an information message and still counts as success,
                ' so the transfer goes on to the next bank.
                If (rDATA(0) = Asc("W") And (Chr(rDATA(1)) + Chr(rDATA(2)) + Chr(rDATA(3)) + Chr(rDATA(4)) = Strings.Right("000" + Hex(&H2400), 4))) Then
                    MessageBox.Show(String.Format(My.Resources.information_powerdown, "Semi-Full"), My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf rDATA(0) <> Asc("W") Or (Chr(rDATA(1)) + Chr(rDATA(2)) + Chr(rDATA(3)) + Chr(rDATA(4)) <> Strings.Right("000" + Hex(bank), 4)) Then 'bank_type
                    MessageBox.Show(My.Resources.comm_failure_format + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    flag = False
                    Exit For
                End If
            End If
            If flag = False Then Exit For
            ' Counts only committed banks. It sets the readTemp offset and the progress base for
            ' the next bank.
            banksWhileCnt = banksWhileCnt + 1
        Next

        ' Reached on every path, so the dialog closes and commUse is released whether or not the
        ' transfer succeeded.
        ProgDialog.Close()

        commUse = False
        Application.UseWaitCursor = False

        Return flag
    End Function

    ''' <summary>
    ''' Sends an "m" mode command and, from the 10-byte reply, sets nowMode and EEPROMMode. It
    ''' returns True on success; every failure path goes through modeWriteFailed, so the cursor and
    ''' commUse are always restored.
    ''' </summary>
    Public Function writeMode(ByVal mode As Integer)
        Dim timeout As Integer

        Dim flag As Boolean = True

        Application.UseWaitCursor = True
        commUse = True

        timeout = 0
        Do While commBusy And (timeout < COMM_TIMEOUT)
            timeout += 1
            Thread.Sleep(1)
        Loop
        If commBusy = True Then
            MessageBox.Show(My.Resources.comm_err_timeout, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return modeWriteFailed()
        End If

        ' Example: mode 2 on socket 1 gives "m01:0002".
        wDATA = "m" + socketNo.ToString("D2") + ":" + Strings.Right("000" + Hex(mode), 4) 'channel,2byte-mode
        dLen = Len(wDATA)
        If write_read_comm(10) = False Then
            Return modeWriteFailed()
        End If

        ' 通信バッファチェック
        If bRet = False Then Return modeWriteFailed()
        If (rDATA(0) = Asc("E") And rDATA(1) = Asc("1")) Then
            MessageBox.Show(String.Format(My.Resources.comm_socket_used, "Semi-Full"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return modeWriteFailed()
        End If
        If (rDATA(0) = Asc("E") And rDATA(1) = Asc("2")) Then
            MessageBox.Show(My.Resources.comm_failure_send, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return modeWriteFailed()
        End If
        If rLen <> 10 Then
            MessageBox.Show(My.Resources.comm_failure_length + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return modeWriteFailed()
        End If
        ' The reply layout is "M", four hex digits, ",", four hex digits, e.g. "M001A,0001".
        If rDATA(0) <> Asc("M") Or rDATA(5) <> Asc(",") Then
            MessageBox.Show(My.Resources.comm_failure_format + Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return modeWriteFailed()
        End If

        ' Each digit is checked before parsing, case-insensitively. Example: "001A" gives 0, 0, 1,
        ' then 1*16+10 = 26.
        nowMode = 0
        For i As Integer = 1 To 4
            If (rDATA(i) >= Asc("0") And rDATA(i) <= Asc("9")) Or (rDATA(i) >= Asc("A") And rDATA(i) <= Asc("F")) Or (rDATA(i) >= Asc("a") And rDATA(i) <= Asc("f")) Then
                nowMode = nowMode * &H10 + Convert.ToInt32(Chr(rDATA(i)), 16)
            Else
                MessageBox.Show(My.Resources.comm_failure_char + Chr(10) + "Colum:" & i & Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return modeWriteFailed()
            End If
        Next i

        ' The same parse applied to bytes 6 to 9.
        EEPROMMode = 0
        For i As Integer = 6 To 9
            If (rDATA(i) >= Asc("0") And rDATA(i) <= Asc("9")) Or (rDATA(i) >= Asc("A") And rDATA(i) <= Asc("F")) Or (rDATA(i) >= Asc("a") And rDATA(i) <= Asc("f")) Then
                EEPROMMode = EEPROMMode * &H10 + Convert.ToInt32(Chr(rDATA(i)), 16)
            Else
                MessageBox.Show(My.Resources.comm_failure_char + Chr(10) + "Colum:" & i & Chr(10) + "DATA:" + Encoding.GetEncoding(932).GetString(rDATA) + Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return modeWriteFailed()
            End If
        Next i

        commUse = False
        Application.UseWaitCursor = False

        Return True
    End Function

    ' A failed mode write frees the link for Timer1's polling again, as a finished one does.
    Private Function modeWriteFailed() As Boolean
        commUse = False
        Application.UseWaitCursor = False
        Return False
    End Function

    ''' <summary>
    ''' Performs one exchange: it sends dLen characters of wDATA and reads up to receivelen bytes
    ''' into rDATA. The count read goes to rLen and the read result to bRet. It returns False only
    ''' when the user cancels, or when a reconnect after Retry fails.
    ''' </summary>
    Public Function write_read_comm(ByVal receivelen As Integer)

        commBusy = True
        ' Discards anything still queued in either direction, so a stale byte can't be taken as
        ' this command's reply.
        bRet = PurgeComm(hComm, PURGE_TXABORT Or PURGE_TXCLEAR Or PURGE_RXABORT Or PURGE_RXCLEAR)

        ' Up to 11 attempts; a new attempt happens only after the user chooses Retry.
        For whilecnt As Integer = 0 To 10

            rLen = 0
            bRet = WriteFile(hComm, wDATA, dLen, wLen, IntPtr.Zero)

            'wait
            For i As Integer = 0 To 1000 Step 1
            Next


            ' Polls the input queue count up to 600001 times and stops as soon as any byte has
            ' arrived.
            For i As Integer = 0 To 600000
                bRet = ClearCommError(hComm, errno, stCOMSTAT)
                rLen = stCOMSTAT.cbInQue
                If rLen <> 0 Then
                    Exit For
                End If
            Next i

            If rLen <> 0 Then
                ' Zeroes 100 bytes, so a short reply leaves zeros rather than the previous reply
                ' in the positions callers check. rDATA must hold at least 100 bytes.
                Array.Clear(rDATA, 0, 100)
                bRet = ReadFile(hComm, rDATA, receivelen, rLen, IntPtr.Zero)
                Exit For
            Else
                ' No byte arrived at all: the link is dropped and the user chooses between
                ' reconnecting and giving up.
                Disconnect()
                Select Case MessageBox.Show(My.Resources.comm_err, My.Resources.messagebox_error, MessageBoxButtons.RetryCancel)
                    Case DialogResult.Retry
                        ' After Retry the loop goes round again and resends the same wDATA over
                        ' the new connection; Connect's mode read uses wDATA, dLen and commBusy
                        ' too, so the command in flight is kept and the link held again.
                        Dim inFlight As String = wDATA
                        Dim inFlightLen As Integer = dLen
                        Connect()
                        If ConnectToolStripMenuItem.Checked = False Then
                            commBusy = False
                            Return False
                        End If
                        wDATA = inFlight
                        dLen = inFlightLen
                        commBusy = True
                    Case Else
                        commBusy = False
                        Return False
                End Select
            End If

        Next

        ' Also reached if all 11 attempts went unanswered and the user kept choosing Retry. rLen
        ' is then 0, so the callers' length checks report the failure.
        commBusy = False

        Return True
    End Function

    ''' <summary>
    ''' Puts the adjustment form and the status panel back to their initial layout. The panel is
    ''' moved only if it exists.
    ''' </summary>
    Private Sub LayoutResetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayoutResetToolStripMenuItem.Click
        ' adjustment
        adjform_init()

        ' panel
        If panelform IsNot Nothing Then
            panelform.Location = New Point(panelform_x, panelform_y)
            panelform.Size = New Size(panelform_w, panelform_h)
        End If
    End Sub

    ''' <summary>
    ''' Each tick polls the unit's status once, if connected and no bulk operation holds commUse,
    ''' and decodes the hex fields into the now* values. commOK tells whether the link is usable on
    ''' this tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim value As Integer

        If ConnectToolStripMenuItem.Checked = True And commUse = False Then

            commOK = True

            ' An exchange is already in flight, so this tick is skipped but commOK stays True.
            If commBusy = True Then
                ' コマンド送信中
            Else
                ' 状態確認コマンド
                If readstatus() = False Then
                    commOK = False
                    Exit Sub
                End If
                ' Fields used here, by index: 0 status, 1 rpm, 2 throttle, 7 rate, 8 rev limit, 9
                ' and 10 temperatures, 11 voltage, 12 injector time, 13 dwell, 14 igniter; indices
                ' 3 to 6 are not read.
                nowstatus = Convert.ToInt32(status_split(0), 16)

                '実行現在rpm
                nowrpm = Convert.ToInt32(status_split(1), 16)
                If nowrpm < 0 Then nowrpm = 0
                ' rpm is clamped to 0..16000 and throttle to 0..1000.
                If nowrpm > 16000 Then nowrpm = 16000

                '現在throttle_position
                nowtps = Convert.ToInt32(status_split(2), 16)
                If nowtps < 0 Then nowtps = 0
                If nowtps > 1000 Then nowtps = 1000

                '適応throttle_position
                value = Convert.ToInt32(status_split(7), 16)
                If value < 0 Then value = 0
                If value > 1000 Then value = 1000
                nowRate = value

                'revlimit
                revlimit = Convert.ToInt32(status_split(8), 16)
                If revlimit < 0 Then revlimit = 0
                If revlimit > 16000 Then revlimit = 16000

                ' 現在温度
                nowtemp = Convert.ToInt32(status_split(9), 16)
                If nowtemp < 0 Then nowtemp = 0
                ' Reads the field as signed 16-bit: example "FFF6" = 65526 becomes 65526 - 65536 =
                ' -10. Exactly 32768 is left unchanged.
                If nowtemp > 32768 Then
                    nowtemp -= &H10000
                End If

                nowkion = Convert.ToInt32(status_split(10), 16)
                If nowkion < 0 Then nowkion = 0
                If nowkion > 32768 Then nowkion -= &H10000

                ' 現在電圧
                nowVolt = Convert.ToInt32(status_split(11), 16)
                If nowVolt < 0 Then nowVolt = 0
                If nowVolt > 65535 Then nowVolt = 65535

                ' ECU dwell
                nowECUDwell = Convert.ToInt32(status_split(13), 16)
                If nowECUDwell < 0 Then nowECUDwell = 0
                If nowECUDwell > 32768 Then nowECUDwell -= &H10000

                ' ECU injecterの時間
                nowECUInjecterOn = Convert.ToInt32(status_split(12), 16)
                If nowECUInjecterOn < 0 Then nowECUInjecterOn = 0
                If nowECUInjecterOn > 65535 Then nowECUInjecterOn = 65535

                ' ECU igniter
                nowECUIgniter = Convert.ToInt32(status_split(14), 16)
                If nowECUIgniter < 0 Then nowECUIgniter = 0
                If nowECUIgniter > 32768 Then nowECUIgniter -= &H10000
                ' Only the upper side is capped after the sign conversion: example "0400" = 1024
                ' becomes 900, while negative values pass through.
                If nowECUIgniter > 900 Then nowECUIgniter = 900

            End If
        Else
            commOK = False
        End If

    End Sub

    ''' <summary>
    ''' Connects first through the Connect menu handler if needed, then shows the status form
    ''' modally. It returns quietly if the connection still failed.
    ''' </summary>
    Private Sub TestToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TestToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then
            ConnectToolStripMenuItem_Click(sender, e)
            If ConnectToolStripMenuItem.Checked = False Then Return
        End If

        Dim mfrm As New Status2Form

        mfrm.ShowDialog()
        mfrm.Dispose()
    End Sub

    Private Sub ReplacerSettingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplacerSettingToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then
            ConnectToolStripMenuItem_Click(sender, e)
            If ConnectToolStripMenuItem.Checked = False Then Return
        End If

        ' The replacer form is offered only when the saved setting says a replacer is fitted;
        ' otherwise an error message is shown.
        If My.Settings.hasReplacer = True Then
            Dim mfrm As New ReplacerSettingForm

            mfrm.ShowDialog()
            mfrm.Dispose()
        Else
            MessageBox.Show(String.Format(My.Resources.noReplacer_message, "Semi-Full"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Connects through Connect_noModeCheck rather than the Connect menu handler before showing the
    ''' ignition mode form.
    ''' </summary>
    Private Sub IgnitionModeSettingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IgnitionModeSettingToolStripMenuItem.Click
        If ConnectToolStripMenuItem.Checked = False Then
            Connect_noModeCheck()
            If ConnectToolStripMenuItem.Checked = False Then Return
        End If

        IgnitionModeSetting()
    End Sub
    Private Sub IgnitionModeSetting()
        Dim mfrm As New IgnitionModeForm

        mfrm.ShowDialog()
        mfrm.Dispose()
    End Sub

    Private Sub CelsiusToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CelsiusToolStripMenuItem.Click
        ' False means Celsius. The setting is saved before the check marks are refreshed.
        My.Settings.unitTemperature = False
        My.Settings.Save()
        tempmode()
    End Sub
    Private Sub FahrenheitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FahrenheitToolStripMenuItem.Click
        My.Settings.unitTemperature = True
        My.Settings.Save()
        tempmode()
    End Sub
    ''' <summary>
    ''' Shows the saved unit in the menu: True checks Fahrenheit, False checks Celsius.
    ''' </summary>
    Private Sub tempmode()
        If My.Settings.unitTemperature = True Then
            CelsiusToolStripMenuItem.Checked = False
            FahrenheitToolStripMenuItem.Checked = True
        Else
            CelsiusToolStripMenuItem.Checked = True
            FahrenheitToolStripMenuItem.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The three window menu items arrange the MDI child windows.
    ''' </summary>
    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        LayoutMdi(MdiLayout.Cascade)
    End Sub
    Private Sub HorizontalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorizontalToolStripMenuItem.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub
    Private Sub VerticalToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticalToolStripMenuItem.Click
        LayoutMdi(MdiLayout.TileVertical)
    End Sub

End Class
