' Drives a serial link to a device and packs table and pump data into a shared byte buffer for
' writing. Each write routine first makes sure the link is up through Connect. Some routines then
' read the setting bank to decide whether to ask which of two banks to target. Each then zeroes
' readTemp, fills it with 16-bit high-byte-first values and fixed-length text fields, and hands it
' to writedata with the bank addresses. The form-taking routines read the values and the bank
' choice from that form, while the array-taking variants receive them as arguments and skip the
' setting read and dialog. readTemp is shared with readdata, so the setting word must be taken
' from it before the buffer is cleared, and Disconnect resets the connection state that every
' write routine tests.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public enrichdata() As Decimal
    Public subdata()() As Decimal
    Public filename() As String
    Public fullpathname() As String
    Public datatype As Integer
    ''' <summary>
    ''' Win32 handle of the open port; Disconnect closes it and sets it back to 0.
    ''' </summary>
    Public hComm As Integer
    Public wLen As Integer
    Public bRet As Boolean
    ''' <summary>
    ''' errno and stCOMSTAT receive the ClearCommError results taken just before the handle is
    ''' closed.
    ''' </summary>
    Public errno As Integer
    Private stCOMSTAT As COMSTAT
    Public socketNo As Integer
    ''' <summary>
    ''' Shared transfer buffer: readdata leaves the read bytes here and the write routines clear and
    ''' fill bytes 0 to 4095 before calling writedata, so it must hold at least 4096 bytes.
    ''' </summary>
    Public readTemp() As Byte

    Public commOK As Boolean
    Public accelpumpSwitch As Boolean
    Public accelpumpBetween As Decimal
    Public enrichSwitch As Boolean

    Friend WithEvents ConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisconnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ConnectToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer


    ''' <summary>
    ''' Sends the stop command only while the menu item shows a live link, but always purges and
    ''' closes the port. It leaves hComm at 0 with only the Connect item enabled.
    ''' </summary>
    Public Sub Disconnect()
        Dim message As String
        Dim Length As Integer
        If ConnectToolStripMenuItem.Checked = True Then
            ' socketNo is formatted as two digits, so 3 gives "q03" and 12 gives "q12".
            message = "q" & socketNo.ToString("D2")   ' 応答を求めない
            Length = message.Length
            'SIOへ送信
            bRet = WriteFile(hComm, message, Length, wLen, IntPtr.Zero)
            ' Lets pending UI messages run before the queues are purged.
            System.Windows.Forms.Application.DoEvents()
        End If
        ' Drops anything still queued in either direction so no stale bytes carry over to the next
        ' connection.
        bRet = PurgeComm(hComm, PURGE_TXABORT Or PURGE_TXCLEAR Or PURGE_RXABORT Or PURGE_RXCLEAR)
        commOK = False
        Timer1.Enabled = False
        ' The write routines test this Checked state to decide whether to call Connect, so
        ' clearing it forces a reconnect on the next write.
        ConnectToolStripMenuItem.Checked = False
        ConnectToolStripMenuItem.Enabled = True
        DisconnectToolStripMenuItem.Enabled = False
        ConnectToolStripButton.BackColor = SystemColors.Control
        ConnectToolStripStatusLabel.Text = My.Resources.status_connect_Disconnect
        ConnectToolStripStatusLabel.ForeColor = Color.Black
        ConnectToolStripStatusLabel.BackColor = Color.LightGray
        ' The port is queried while still open, then closed once.
        bRet = ClearCommError(hComm, errno, stCOMSTAT)
        bRet = CloseHandle(hComm)
        hComm = 0
    End Sub
    'ツールバーがクリックされた時に呼び出されます
    Private Sub ConnectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectToolStripButton.Click
        ' The toolbar button toggles: a live link is closed, otherwise the connect handler runs.
        If ConnectToolStripMenuItem.Checked = True Then
            DisconnectToolStripMenuItem_Click(sender, e)
        Else
            ConnectToolStripMenuItem_Click(sender, e)
        End If
    End Sub

    'テーブルフォーム書き込み関数(汎用)-------------------------------------------------------------------
    Public Function WriteMapDatagrid(ByVal childFrm As TableForm) As Boolean
        ' Packs a TableForm's grid, sub rows and text into readTemp and writes them to the bank or
        ' banks for its dataType. Returns False if no link opens, the setting read fails, the user
        ' cancels the bank dialog, or writedata fails; on True, childFrm.writedmap and writedate
        ' hold what was sent.
        Dim data As Decimal
        Dim i, j As Integer
        Dim sub_x As Decimal
        Dim sub2_x As Decimal
        Dim sub3_x As Decimal
        Dim MapSelectBox As MapSelectForm
        Dim writeMap As Integer
        Dim writeMap_H As Integer

        Dim settingWord As Integer
        '通信開始チェック-----------------------------------------------------------------------
        If ConnectToolStripMenuItem.Checked = False Then           '通信していないなら
            ' Connect is expected to set the menu item's Checked when the port opens; rechecking
            ' it is the only success test.
            Connect()                                              '通信開始処理へ
            If ConnectToolStripMenuItem.Checked = False Then   '通信できないならこの行へ
                Return False
            End If
        End If

        'マップ切り替えマップがあればマップ切り替えスイッチがONか確認----------------------------------
        If (MAP_BANK_1(childFrm.dataType) <> 0) Then
            If (Me.readdata(My.Resources.title_setting_read, New Integer() {SETTING_BANK}) = False) Then
                Return False
            End If
            ' The setting word is bytes 16 and 17 of the read result, high byte first, and must be
            ' taken before the buffer is cleared below. Bit 0 set means the user is asked which
            ' bank to write.
            settingWord = CInt(readTemp(16)) * &H100 + CInt(readTemp(17))
            If ((settingWord And 1) <> 0) Then
                MapSelectBox = New MapSelectForm()
                MapSelectBox.mapname = MAP_NAME(childFrm.dataType)
                ' Preselects the bank last written from this form; Cancel aborts the whole write.
                MapSelectBox.check = childFrm.writedmap
                If (MapSelectBox.ShowDialog() = DialogResult.OK) Then
                    childFrm.writedmap = MapSelectBox.result
                Else
                    MapSelectBox.Dispose()
                    Return False
                End If
                MapSelectBox.Dispose()
            Else
                childFrm.writedmap = 0
            End If
        Else
            childFrm.writedmap = 0
        End If
        '枠内書き込みデータをusartにセット--------------------------------------------------
        For j = 0 To 4095
            readTemp(j) = &H0
        Next
        'マップ書き込みと
        For i = 0 To 20 '終了行数-1
            For x = 0 To SPDCOLUM(childFrm.dataType) - 1    'フォームの中のチェック行はDataGridView1（例の場合）		
                data = CDec(childFrm.DataGridViewUserControl1(x, 20 - i).Value)
                ' Scaled to device units, then clamped. Signed types are limited to -32768..32767,
                ' with negatives stored as value+65536; unsigned types are limited to 0..65535.
                ' E.g. -1.5 with an adjust of 10 gives -15, then 65521, sent as bytes 255 and 241
                ' (&HFFF1).
                data = data * (MAP_POINTADJUST(childFrm.dataType))
                If MAP_SIGNFLAG(childFrm.dataType) = True Then
                    If data > 32767 Then data = 32767
                    If data < -32768 Then data = -32768
                    If data < 0 Then data = 65536 + data
                Else
                    If data > 65535 Then data = 65535
                    If data < 0 Then data = 0
                End If
                If x > 31 Then
                    ' Convert.ToInt64 rounds the decimal to the nearest integer (ties to even). It
                    ' is then split into a high byte (\ 256) and a low byte (And &HFF).
                    readTemp((i * 32 + x - 32) * 2 + 0 + &H800) = System.Convert.ToInt64(data) \ 256
                    readTemp((i * 32 + x - 32) * 2 + 1 + &H800) = System.Convert.ToInt64(data) And &HFF
                Else
                    readTemp((i * 32 + x) * 2 + 0) = System.Convert.ToInt64(data) \ 256
                    readTemp((i * 32 + x) * 2 + 1) = System.Convert.ToInt64(data) And &HFF
                End If
            Next

        Next i
        If SUBFORM_FLAG(childFrm.dataType) = True Then
            'サブデータ書き込みと
            For x = 0 To SUBFORM_COLUM(childFrm.dataType) - 1
                ' Sub row 1 goes at &H540, two bytes per column, with columns 32 and up at &HD40.
                ' It is rounded to an integer before clamping and follows the main table's sign
                ' flag.
                sub_x = CType(childFrm.subdata(x), Decimal)
                sub_x = sub_x * SUBFORM_POINTADJUST(childFrm.dataType)
                sub_x = Convert.ToInt32(sub_x)
                If MAP_SIGNFLAG(childFrm.dataType) = True Then
                    If sub_x > 32767 Then sub_x = 32767
                    If sub_x < -32768 Then sub_x = -32768
                    If sub_x < 0 Then sub_x = 65536 + sub_x
                Else
                    If sub_x > 65535 Then sub_x = 65535
                    If sub_x < 0 Then sub_x = 0
                End If
                If x > 31 Then
                    readTemp((x - 32) * 2 + 0 + &H540 + &H800) = System.Convert.ToInt64(sub_x) \ 256
                    readTemp((x - 32) * 2 + 1 + &H540 + &H800) = System.Convert.ToInt64(sub_x) And &HFF
                Else
                    readTemp(x * 2 + &H540) = System.Convert.ToInt64(sub_x) \ 256
                    readTemp((x * 2) + +&H540 + 1) = System.Convert.ToInt64(sub_x) And &HFF
                End If
            Next
        End If

        If SUBFORM2_FLAG(childFrm.dataType) = True Then
            'サブデータ2書き込みと
            For x = 0 To SUBFORM2_COLUM(childFrm.dataType) - 1
                ' Sub row 2 goes at &H580 and is always clamped as signed, whatever MAP_SIGNFLAG
                ' says.
                sub2_x = CType(childFrm.subdata2(x), Decimal)
                sub2_x = sub2_x * SUBFORM2_POINTADJUST(childFrm.dataType)
                sub2_x = Convert.ToInt32(sub2_x)
                If sub2_x > 32767 Then sub2_x = 32767
                If sub2_x < -32768 Then sub2_x = -32768
                If sub2_x < 0 Then sub2_x = 65536 + sub2_x
                readTemp(x * 2 + &H580) = System.Convert.ToInt64(sub2_x) \ 256
                readTemp((x * 2) + +&H580 + 1) = System.Convert.ToInt64(sub2_x) And &HFF
            Next
        End If

        If SUBFORM3_FLAG(childFrm.dataType) = True Then
            'サブデータ3書き込みと
            For x = 0 To SUBFORM3_COLUM(childFrm.dataType) - 1
                ' Sub row 3 goes at &H5C0 with a signed clamp. Unlike rows 1 and 2 it is not
                ' rounded first, so rounding happens only at the byte split.
                sub3_x = CType(childFrm.subdata3(x), Decimal)
                sub3_x = sub3_x * SUBFORM3_POINTADJUST(childFrm.dataType)
                If sub3_x > 32767 Then sub3_x = 32767
                If sub3_x < -32768 Then sub3_x = -32768
                If sub3_x < 0 Then sub3_x = 65536 + sub3_x
                readTemp(x * 2 + &H5C0) = System.Convert.ToInt64(sub3_x) \ 256
                readTemp((x * 2) + +&H5C0 + 1) = System.Convert.ToInt64(sub3_x) And &HFF
            Next
        End If
        'バージョンデータ
        StringToByte(&H600, childFrm.version, 32)
        StringToByte(&H620, childFrm.model, 32)
        ' The new write time is stored back on the form so it reflects what was sent.
        childFrm.writedate = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(&H640, childFrm.writedate, 32)
        StringToByte(&H660, DATATYPE_CONST(childFrm.dataType), 32)
        StringToByte(&H680, childFrm.filename, 128)
        StringToByte(&H700, childFrm.comment, 256)
        writeMap = MAP_BANK(childFrm.dataType)
        writeMap_H = MAP_BANK_H(childFrm.dataType)
        ' The alternate bank is used only when the type has one and the chosen bank is 1.
        If (MAP_BANK_1(childFrm.dataType) <> 0) And childFrm.writedmap = 1 Then
            writeMap = MAP_BANK_1(childFrm.dataType)
            writeMap_H = MAP_BANK_1H(childFrm.dataType)
        End If
        ' Tables wider than 32 columns also fill the buffer half from &H800, so the high-bank pair
        ' is passed too. Each bank is given as its address and its address plus &H400.
        If SPDCOLUM(childFrm.dataType) > 32 Then
            If (Me.writedata(My.Resources.title_data_write, New Integer() {writeMap, writeMap + &H400, writeMap_H, writeMap_H + &H400}) = False) Then
                Return False
            End If
        Else
            If (Me.writedata(My.Resources.title_data_write, New Integer() {writeMap, writeMap + &H400}) = False) Then
                Return False
            End If
        End If

        Return True
    End Function

    'テーブルフォーム書き込み関数-------------------------------------------------------------------
    Public Function tableForm_Write(ByVal maindata As System.Array, ByVal subdata As System.Array, ByVal subdata2 As System.Array, ByVal subdata3 As System.Array, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String, ByVal map As Integer) As Boolean
        ' Same layout and bank rules as WriteMapDatagrid, but values come as arrays and the bank
        ' comes from map, with no setting read or dialog. maindata is indexed (column, row) like
        ' the grid.
        Dim data As Decimal
        Dim sub_x As Decimal
        Dim sub2_x As Decimal
        Dim sub3_x As Decimal
        Dim i, j, x As Integer
        Dim writeMap As Integer
        Dim writeMap_H As Integer

        '通信開始チェック-----------------------------------------------------------------------
        If ConnectToolStripMenuItem.Checked = False Then           '通信していないなら
            Connect()                                              '通信開始処理へ
            If ConnectToolStripMenuItem.Checked = False Then   '通信できないならこの行へ
                Return False
            End If
        End If
        '枠内書き込みデータをusartにセット--------------------------------------------------
        For j = 0 To 4095
            readTemp(j) = &H0
        Next
        'マップ書き込みと
        For i = 0 To 20 '終了行数-1
            For x = 0 To SPDCOLUM(datatype) - 1    'フォームの中のチェック行はDataGridView1（例の場合）		
                ' 20 - i reverses the rows again, so maindata row 20 lands in buffer row 0.
                data = CDec(maindata(x, 20 - i))
                data = data * (MAP_POINTADJUST(datatype))
                If MAP_SIGNFLAG(datatype) = True Then
                    If data > 32767 Then data = 32767
                    If data < -32768 Then data = -32768
                    If data < 0 Then data = 65536 + data
                Else
                    If data > 65535 Then data = 65535
                    If data < 0 Then data = 0
                End If
                If x > 31 Then                  'アドレス上位下位設定
                    readTemp((i * 32 + x - 32) * 2 + 0 + &H800) = System.Convert.ToInt64(data) \ 256
                    readTemp((i * 32 + x - 32) * 2 + 1 + &H800) = System.Convert.ToInt64(data) And &HFF
                Else
                    readTemp((i * 32 + x) * 2 + 0) = System.Convert.ToInt64(data) \ 256
                    readTemp((i * 32 + x) * 2 + 1) = System.Convert.ToInt64(data) And &HFF
                End If
            Next

        Next i
        If SUBFORM_FLAG(datatype) = True Then
            'サブデータ書き込みと
            For x = 0 To SUBFORM_COLUM(datatype) - 1
                ' Sub row 1 keeps the same rules as the form version: rounded, clamped by the main
                ' table's sign flag, and split across &H540 and &HD40.
                sub_x = CType(subdata(x), Decimal)
                sub_x = sub_x * SUBFORM_POINTADJUST(datatype)
                sub_x = Convert.ToInt32(sub_x)
                If MAP_SIGNFLAG(datatype) = True Then
                    If sub_x > 32767 Then sub_x = 32767
                    If sub_x < -32768 Then sub_x = -32768
                    If sub_x < 0 Then sub_x = 65536 + sub_x
                Else
                    If sub_x > 65535 Then sub_x = 65535
                    If sub_x < 0 Then sub_x = 0
                End If
                If x > 31 Then                  'アドレス上位下位設定
                    readTemp((x - 32) * 2 + 0 + &H540 + &H800) = System.Convert.ToInt64(sub_x) \ 256
                    readTemp((x - 32) * 2 + 1 + &H540 + &H800) = System.Convert.ToInt64(sub_x) And &HFF
                Else
                    readTemp(x * 2 + &H540) = System.Convert.ToInt64(sub_x) \ 256
                    readTemp(x * 2 + &H540 + 1) = System.Convert.ToInt64(sub_x) And &HFF
                End If
            Next
        End If

        If SUBFORM2_FLAG(datatype) = True Then
            'サブデータ2書き込みと
            For x = 0 To SUBFORM2_COLUM(datatype) - 1
                sub2_x = CType(subdata2(x), Decimal)
                sub2_x = sub2_x * SUBFORM2_POINTADJUST(datatype)
                sub2_x = Convert.ToInt32(sub2_x)
                If sub2_x > 32767 Then sub2_x = 32767
                If sub2_x < -32768 Then sub2_x = -32768
                If sub2_x < 0 Then sub2_x = 65536 + sub2_x
                readTemp(x * 2 + &H580) = System.Convert.ToInt64(sub2_x) \ 256
                readTemp(x * 2 + &H580 + 1) = System.Convert.ToInt64(sub2_x) And &HFF
            Next
        End If

        If SUBFORM3_FLAG(datatype) = True Then
            'サブデータ3書き込みと
            For x = 0 To SUBFORM3_COLUM(datatype) - 1
                sub3_x = CType(subdata3(x), Decimal)
                sub3_x = sub3_x * SUBFORM3_POINTADJUST(datatype)
                If sub3_x > 32767 Then sub3_x = 32767
                If sub3_x < -32768 Then sub3_x = -32768
                If sub3_x < 0 Then sub3_x = 65536 + sub3_x
                readTemp(x * 2 + &H5C0) = System.Convert.ToInt64(sub3_x) \ 256
                readTemp(x * 2 + &H5C0 + 1) = System.Convert.ToInt64(sub3_x) And &HFF
            Next
        End If
        'バージョンデータ
        StringToByte(&H600, version, 32)
        StringToByte(&H620, model, 32)
        ' writedate is a ByVal copy, so the new time goes only into the buffer, not back to the
        ' caller.
        writedate = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(&H640, writedate, 32)
        StringToByte(&H660, DATATYPE_CONST(datatype), 32)
        StringToByte(&H680, filename, 128)
        StringToByte(&H700, comment, 256)
        writeMap = MAP_BANK(datatype)
        writeMap_H = MAP_BANK_H(datatype)
        ' Any map value other than 1 writes the primary bank.
        If (MAP_BANK_1(datatype) <> 0) And map = 1 Then
            writeMap = MAP_BANK_1(datatype)
            writeMap_H = MAP_BANK_1H(datatype)
        End If
        If SPDCOLUM(datatype) > 32 Then
            ' Unlike WriteMapDatagrid, the progress title is prefixed with the map's name.
            If (Me.writedata(MAP_NAME(datatype) & My.Resources.title_data_write, New Integer() {writeMap, writeMap + &H400, writeMap_H, writeMap_H + &H400}) = False) Then
                Return False
            End If
        Else
            If (Me.writedata(MAP_NAME(datatype) & My.Resources.title_data_write, New Integer() {writeMap, writeMap + &H400}) = False) Then
                Return False
            End If
        End If
        Return True

    End Function
    'テーブルフォーム書き込み関数-------------------------------------------------------------------
    Public Function WritePumpData(ByVal childFrm As pumpForm) As Boolean
        ' Packs a pumpForm's switches, 2×16 pump table and enrich row into the first &H400 bytes
        ' of readTemp and writes a single bank. Unlike WriteMapDatagrid it always reads the
        ' setting bank, because the pump bank choice does not depend on a data type.
        Dim data As Decimal
        Dim i, j As Integer
        Dim Address As Integer
        Dim MapSelectBox As MapSelectForm
        Dim settingWord As Integer

        '通信開始チェック-----------------------------------------------------------------------
        If ConnectToolStripMenuItem.Checked = False Then           '通信していないなら
            Connect()                                              '通信開始処理へ
            If ConnectToolStripMenuItem.Checked = False Then   '通信できないならこの行へ
                Return False
            End If
        End If

        If ConnectToolStripMenuItem.Checked = False Then           '通信していないなら
            Connect()                                              '通信開始処理へ
            If ConnectToolStripMenuItem.Checked = False Then   '通信できないならこの行へ
                Return False
            End If
        End If

        'マップ切り替えマップがあればマップ切り替えスイッチがONか確認----------------------------------

        If (Me.readdata(My.Resources.title_setting_read, New Integer() {SETTING_BANK}) = False) Then
            Return False
        End If
        settingWord = CInt(readTemp(16)) * &H100 + CInt(readTemp(17))
        If ((settingWord And 1) <> 0) Then
            MapSelectBox = New MapSelectForm()
            MapSelectBox.mapname = PUMP_NAME
            MapSelectBox.check = childFrm.writedmap
            If (MapSelectBox.ShowDialog() = DialogResult.OK) Then
                childFrm.writedmap = MapSelectBox.result
            Else
                MapSelectBox.Dispose()
                Return False
            End If
            MapSelectBox.Dispose()
        Else
            childFrm.writedmap = 0
        End If
        '枠内書き込みデータをusartにセット--------------------------------------------------
        For j = 0 To 4095
            readTemp(j) = &H0
        Next

        ' Word 0 (bytes 0–1) carries the pump switch as 0 or 1.
        If (childFrm.accelpumpSwitch = True) Then
            data = 1
        Else
            data = 0
        End If
        readTemp(0) = System.Convert.ToInt64(data) \ 256
        readTemp(1) = System.Convert.ToInt64(data) And &HFF
        ' Word 1 is accelpumpBetween scaled by &H3E8 (1000), e.g. 0.25 becomes 250, sent as bytes
        ' 0 and 250. Bytes 4–5 stay zero.
        data = childFrm.accelpumpBetween * &H3E8
        readTemp(2) = System.Convert.ToInt64(data) \ 256
        readTemp(3) = System.Convert.ToInt64(data) And &HFF
        If (childFrm.enrichSwitch = True) Then
            data = 1
        Else
            data = 0
        End If
        ' Word 3 (bytes 6–7) carries the enrich switch as 0 or 1.
        readTemp(6) = System.Convert.ToInt64(data) \ 256
        readTemp(7) = System.Convert.ToInt64(data) And &HFF

        ' Pump table: row i starts at byte 32 + i*32 with 16 words per row, so row 0 fills bytes
        ' 32–63 and row 1 fills 64–95. Values are written without scaling or clamping.
        For i = 0 To 1
            For j = 0 To 15
                data = CDec(childFrm.pumpdata(i, j))
                readTemp(i * 32 + j * 2 + 32) = System.Convert.ToInt64(data) \ 256
                readTemp(i * 32 + j * 2 + 33) = System.Convert.ToInt64(data) And &HFF
            Next
        Next


        ' Enrich row starts at &H100, two bytes per value, scaled by ENRICH_POINTADJUST_ENIGMA
        ' with no clamp.
        For i = 0 To ENRICH_COLUM - 1
            data = CType(childFrm.enrichdata(i), Decimal)
            data = data * ENRICH_POINTADJUST_ENIGMA
            readTemp(i * 2 + &H100) = System.Convert.ToInt64(data) \ 256
            readTemp(i * 2 + &H100 + 1) = System.Convert.ToInt64(data) And &HFF
        Next

        'バージョンデータ
        StringToByte(&H200, childFrm.version, 32)
        StringToByte(&H220, childFrm.model, 32)
        childFrm.writedate = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(&H240, childFrm.writedate, 32)
        StringToByte(&H260, "ACCELPUMP", 32)
        StringToByte(&H280, childFrm.filename, 128)
        StringToByte(&H300, childFrm.comment, 256)
        ' writedmap 1 selects PUMP_BANK1; any other value writes PUMP_BANK.
        Address = PUMP_BANK
        If (childFrm.writedmap = 1) Then Address = PUMP_BANK1
        If (Me.writedata(My.Resources.title_data_write, New Integer() {Address}) = False) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Array-based counterpart of WritePumpData with the same byte layout. The bank comes from map
    ''' with no setting read or dialog, and the progress title is prefixed with ENRICH_NAME.
    ''' </summary>
    Public Function pumpForm_Write(ByVal pumpdata As System.Array, ByVal enrichdata As System.Array, ByVal switch As Boolean, ByVal between As Decimal, ByVal enrichSwitch As Boolean, ByVal datatype As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String, ByVal map As Integer) As Boolean
        Dim data As Decimal
        Dim i, j As Integer
        Dim Address As Integer
        ' Values above 1 fall back to bank 0, e.g. map 2 becomes 0; together with the test below,
        ' only 1 ever selects PUMP_BANK1.
        If (map > 1) Then map = 0
        '通信開始チェック-----------------------------------------------------------------------
        If ConnectToolStripMenuItem.Checked = False Then           '通信していないなら
            Connect()                                              '通信開始処理へ
            If ConnectToolStripMenuItem.Checked = False Then   '通信できないならこの行へ
                Return False
            End If
        End If
        '枠内書き込みデータをusartにセット--------------------------------------------------
        For j = 0 To 4095
            readTemp(j) = &H0
        Next

        If (switch = True) Then
            data = 1
        Else
            data = 0
        End If
        readTemp(0) = System.Convert.ToInt64(data) \ 256
        readTemp(1) = System.Convert.ToInt64(data) And &HFF
        data = between * &H3E8
        readTemp(2) = System.Convert.ToInt64(data) \ 256
        readTemp(3) = System.Convert.ToInt64(data) And &HFF
        If (enrichSwitch = True) Then
            data = 1
        Else
            data = 0
        End If
        readTemp(6) = System.Convert.ToInt64(data) \ 256
        readTemp(7) = System.Convert.ToInt64(data) And &HFF

        For i = 0 To 1
            For j = 0 To 15
                ' pumpdata is indexed (row, column): two rows of 16, packed as in WritePumpData.
                data = CDec(pumpdata(i, j))
                readTemp(i * 32 + j * 2 + 32) = System.Convert.ToInt64(data) \ 256
                readTemp(i * 32 + j * 2 + 33) = System.Convert.ToInt64(data) And &HFF
            Next
        Next


        For i = 0 To ENRICH_COLUM - 1
            data = CType(enrichdata(i), Decimal)
            data = data * ENRICH_POINTADJUST_ENIGMA
            readTemp(i * 2 + &H100) = System.Convert.ToInt64(data) \ 256
            readTemp(i * 2 + &H100 + 1) = System.Convert.ToInt64(data) And &HFF
        Next

        'バージョンデータ
        StringToByte(&H200, version, 32)
        StringToByte(&H220, model, 32)
        ' writedate is a ByVal copy, so the caller's value stays unchanged; the new time reaches
        ' only the buffer.
        writedate = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
        StringToByte(&H240, writedate, 32)
        StringToByte(&H260, "ACCELPUMP", 32)
        StringToByte(&H280, filename, 128)
        StringToByte(&H300, comment, 256)
        Address = PUMP_BANK
        If (map = 1) Then Address = PUMP_BANK1
        If (Me.writedata(ENRICH_NAME & My.Resources.title_data_write, New Integer() {Address}) = False) Then
            Return False
        End If
        Return True
    End Function

End Class
