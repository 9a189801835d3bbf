' Reads memory banks, status and mode from a device over a request/reply exchange into Form1's
' shared fields. Each function puts an ASCII command in wDATA and its length in dLen, and calls
' write_read_comm with the expected reply length. It then checks bRet, an "E1" reply prefix, the
' reply length in rLen and the leading letter of rDATA before decoding. readdata fills readTemp
' block by block behind a progress dialog that can abort, waiting on commBusy before each block;
' the other functions fill status_split, status2_split, nowMode and EEPROMMode. Every function
' returns a boxed Boolean that is False at the first failed check.
Option Strict Off
Option Explicit On

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by readmode, from the first four hex digits of its reply, and reset to 0 just
    ''' before parsing.
    ''' </summary>
    Public nowMode As Integer
    ''' <summary>
    ''' Set by readmode from the four hex digits after the comma.
    ''' </summary>
    Public EEPROMMode As Integer
    ''' <summary>
    ''' Command text sent by write_read_comm; dLen is set to its length just before every call.
    ''' </summary>
    Public wDATA As String
    ''' <summary>
    ''' Reply bytes and, in rLen, their count, read back after write_read_comm returns.
    ''' </summary>
    Public rDATA() As Byte
    Public dLen As Integer
    Public rLen As Integer
    ''' <summary>
    ''' Upper bound of readdata's commBusy wait: 101 polls with a 1 ms sleep between them.
    ''' </summary>
    Private Const COMM_TIMEOUT As Integer = 100

    Public status_split() As String
    Public status2_split() As String
    ''' <summary>
    ''' Polled before every block request in readdata; if still True after the wait, the read stops
    ''' with a timeout message.
    ''' </summary>
    Public commBusy As Boolean
    ''' <summary>
    ''' True for the whole of readdata and cleared just before it returns, on success and failure
    ''' alike.
    ''' </summary>
    Public commUse As Boolean

    ''' <summary>
    ''' Each bank is read as 32 blocks of 32 bytes, so bank n of the list lands at readTemp offset
    ''' n*1024. The dialog is closed and the wait cursor cleared on every path; an empty bank list
    ''' reads nothing and returns True.
    ''' </summary>
    Public Function readdata(ByVal formtitle As String, ByVal ParamArray banks As Integer()) As Object
        Dim i, k, TimeoutCounter, address, loadcounter, sum As Integer
        Dim high1 As Byte
        Dim low1 As Byte
        Dim retBool As Boolean

        retBool = True

        commUse = True
        Application.UseWaitCursor = True
        ProgDialog.Label2.Text = formtitle & My.Resources.title_data_ing
        ProgDialog.ProgressBar1.Minimum = 0
        ' One progress step per byte stored, hence 1024 per bank.
        ProgDialog.ProgressBar1.Maximum = 1024 * banks.Count
        loadcounter = 0
        ProgDialog.ProgressBar1.Value = 0
        Me.AddOwnedForm(ProgDialog)
        ProgDialog.Show()

        For Each bank As Integer In banks
            ' Out-of-range banks are replaced rather than skipped: bank &H1000 reads &H1800 to
            ' &H1BFF.
            If (bank < &H1800) Or (bank > &HAB00) Then bank = &H1800

            address = 0
            Do While (address < &H400)
                ProgDialog.ProgressBar1.Value = loadcounter
                ' With two banks and loadcounter 512 this shows "25%".
                ProgDialog.Label1.Text = CStr(Int(ProgDialog.ProgressBar1.Value * 100 / ProgDialog.ProgressBar1.Maximum)) & "%"
                ProgDialog.Update()
                ' Lets the Abort button's click reach the dialog between blocks.
                Application.DoEvents()
                ' Exit For here and below leaves the bank loop at once, so no later bank is read.
                If (ProgDialog.DialogResult = DialogResult.Abort) Then
                    MessageBox.Show(formtitle & " " & My.Resources.title_data_abort, My.Resources.messagebox_infomation, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    retBool = False
                    Exit For
                End If

                'I GUESS HERE WE NEED TO WAIT
                For TimeoutCounter = 0 To COMM_TIMEOUT
                    If commBusy = False Then Exit For
                    Threading.Thread.Sleep(1)
                Next
                If (commBusy = True) Then
                    MessageBox.Show(My.Resources.comm_err_timeout, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    retBool = False
                    Exit For
                End If

                ' Request is "r", the two-digit socket, ":" and the four-digit hex address; socket
                ' 3, bank &H1800 and address &H20 give "r03:1820".
                wDATA = "r" & socketNo.ToString("D2") & ":" & Microsoft.VisualBasic.Right("000" & Hex(address + bank), 4)
                dLen = Len(wDATA)

                ' The argument matches the 74-byte reply length checked below.
                If write_read_comm(74) = False Then 'Ä¾ÓüýêV
                    retBool = False
                    Exit For
                End If

                If bRet = False Then
                    MessageBox.Show(My.Resources.comm_failure & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    retBool = False
                    Exit For
                End If

                'ŽpŒ`ƒ`ƒFƒbƒN
                If rDATA(0) = Asc("E") And rDATA(1) = Asc("1") Then
                    ' The "E1" test runs before the length test, so a short error reply gets this
                    ' message rather than a length fault.
                    MessageBox.Show(String.Format(My.Resources.comm_socket_used, "Semi-Full"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    retBool = False
                    Exit For
                End If

                'ŽóM’·‚³ƒ`ƒFƒbƒN
                If rLen <> 74 Then
                    MessageBox.Show(My.Resources.comm_failure_length & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    retBool = False
                    Exit For
                End If

                'ŽóMƒtƒH[ƒ}ƒbƒgƒ`ƒFƒbƒN
                If (rDATA(0) <> Asc("R")) Or (Chr(rDATA(1)) & Chr(rDATA(2)) & Chr(rDATA(3)) & Chr(rDATA(4)) <> Microsoft.VisualBasic.Right("000" & Hex(address + bank), 4)) Or (rDATA(5) <> Asc(":")) Then
                    ' Reply layout: "R" at 0, the echoed four-digit address at 1-4, ":" at 5, 64
                    ' hex characters at 6-69 and the checksum at 70-73.
                    MessageBox.Show(My.Resources.comm_failure_format & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    retBool = False
                    Exit For
                End If

                sum = 0
                ' The checksum is the byte sum of positions 0 to 69, truncated to 16 bits, e.g. a
                ' sum of &H1A2B3 must match "A2B3". The error message shows the untruncated sum;
                ' checksum characters that are not hex fail the check the same way.
                For i = 0 To 69
                    sum += rDATA(i)
                Next
                Dim replySum As Integer
                ' AllowHexSpecifier parses the four characters as hex with no prefix, accepting
                ' upper- and lowercase digits.
                If Not Integer.TryParse(Chr(rDATA(70)) & Chr(rDATA(71)) & Chr(rDATA(72)) & Chr(rDATA(73)), Globalization.NumberStyles.AllowHexSpecifier, Nothing, replySum) OrElse (sum And &HFFFF) <> replySum Then
                    MessageBox.Show(My.Resources.comm_failure_checksum & "CHECKSUM:" & sum & Chr(10) & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    retBool = False
                    Exit For
                End If

                ' Each of the 32 bytes comes from two hex characters, high first: k=0 uses
                ' positions 6 and 7, so "3F" stores 63 at readTemp(loadcounter).
                For k = 0 To 31
                    high1 = rDATA(k * 2 + 6)
                    low1 = rDATA(k * 2 + 7)

                    If (((low1 >= &H30) And (low1 <= &H39)) Or ((low1 >= &H41) And (low1 <= &H46)) Or ((low1 >= &H61) And (low1 <= &H66))) And (((high1 >= &H30) And (high1 <= &H39)) Or ((high1 >= &H41) And (high1 <= &H46)) Or ((high1 >= &H61) And (high1 <= &H66))) Then
                        readTemp(loadcounter + k) = CByte(Convert.ToInt32(Chr(high1) & Chr(low1), 16))
                    Else
                        MessageBox.Show(My.Resources.comm_failure_char & Chr(10) & "Colum:" & k & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        retBool = False
                        ' This Exit For only leaves the k loop; the retBool tests below carry the
                        ' failure out through the Do and bank loops.
                        Exit For
                    End If
                    If (retBool = False) Then Exit For
                Next
                If (retBool = False) Then Exit Do

                ' loadcounter steps by the 32 bytes stored and address by &H20, so 32 passes cover
                ' &H000 to &H3E0 and stop at &H400.
                loadcounter += 32
                address += &H20
            Loop

            If (retBool = False) Then Exit For
        Next

        ProgDialog.Close()
        Application.UseWaitCursor = False
        commUse = False
        Return retBool
    End Function

    '$s<SOCKETŽóM>:<XX>\r<XXXX>:<XX><XX><XX><XX>\n
    Public Function readstatus() As Object
        ' Sends "s" and the two-digit socket, e.g. "s03". Only a wrong length shows a message; a
        ' false bRet, an "E1" reply or a wrong leading letter returns False silently, and no
        ' commBusy wait is done.
        wDATA = "s" & socketNo.ToString("D2")
        dLen = Len(wDATA)

        If write_read_comm(70) = False Then 'Ä¾ÓüýêV
            Return False
        End If

        If bRet = False Then
            Return False
        End If

        If rDATA(0) = Asc("E") And rDATA(1) = Asc("1") Then
            Return False
        End If

        'ŽóM’·‚³ƒ`ƒFƒbƒN
        If rLen <> 70 Then
            MessageBox.Show(My.Resources.comm_failure_length & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        'ŽóMƒtƒH[ƒ}ƒbƒgƒ`ƒFƒbƒN
        If (rDATA(0) <> Asc("S")) Then Return False

        Dim i As Integer

        For i = 0 To 17
            ' Takes 18 four-character fields starting just after the leading "S", decoded with
            ' code page 932. status_split must already hold at least 18 slots, and it is
            ' overwritten only after every check has passed.
            status_split(i) = System.Text.Encoding.GetEncoding(932).GetString(rDATA, i * 4 + 1, 4)
        Next

        Return True
    End Function

    '$t<SOCKETŽóM>:<XX>\r<XXXX>:<XX><XX><XX><XX>\n
    Public Function readstatus2() As Object
        ' Same exchange as readstatus, with "t", a reply led by "T", and results written to
        ' status2_split.
        wDATA = "t" & socketNo.ToString("D2")
        dLen = Len(wDATA)

        If write_read_comm(70) = False Then 'Ä¾ÓüýêV
            Return False
        End If

        If bRet = False Then
            Return False
        End If

        If rDATA(0) = Asc("E") And rDATA(1) = Asc("1") Then
            Return False
        End If

        'ŽóM’·‚³ƒ`ƒFƒbƒN
        If rLen <> 70 Then
            MessageBox.Show(My.Resources.comm_failure_length & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        'ŽóMƒtƒH[ƒ}ƒbƒgƒ`ƒFƒbƒN
        If (rDATA(0) <> Asc("T")) Then Return False

        Dim i As Integer

        For i = 0 To 17
            status2_split(i) = System.Text.Encoding.GetEncoding(932).GetString(rDATA, i * 4 + 1, 4)
        Next

        Return True
    End Function

    Public Function readmode() As Object
        Dim i As Integer
        ' Sends "m" and the two-digit socket and expects a 10-byte reply: "M", four hex digits,
        ' ",", four hex digits.
        wDATA = "m" & socketNo.ToString("D2")
        dLen = Len(wDATA)

        If write_read_comm(10) = False Then 'Ä¾ÓüýêV
            Return False
        End If

        If bRet = False Then
            Return False
        End If

        If rDATA(0) = Asc("E") And rDATA(1) = Asc("1") Then
            MessageBox.Show(String.Format(My.Resources.comm_socket_used, "Semi-Full"), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        ' "E2" gets its own message; both error prefixes are tested before the length.
        If rDATA(0) = Asc("E") And rDATA(1) = Asc("2") Then
            MessageBox.Show(My.Resources.comm_failure_send, My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        'ŽóM’·‚³ƒ`ƒFƒbƒN

        If rLen <> 10 Then
            MessageBox.Show(My.Resources.comm_failure_length & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        'ŽóMƒtƒH[ƒ}ƒbƒgƒ`ƒFƒbƒN
        If (rDATA(0) <> Asc("M")) Or (rDATA(5) <> Asc(",")) Then
            MessageBox.Show(My.Resources.comm_failure_format & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        nowMode = 0
        ' Accumulates four hex digits, most significant first: "M01A3,0010" gives 0, 1, 26 and
        ' then 419.
        For i = 1 To 4
            If ((rDATA(i) >= &H30) And (rDATA(i) <= &H39)) Or ((rDATA(i) >= &H41) And (rDATA(i) <= &H46)) Or ((rDATA(i) >= &H61) And (rDATA(i) <= &H66)) Then
                nowMode = nowMode * 16 + Convert.ToInt32(Chr(rDATA(i)), 16)
            Else
                ' On a bad digit nowMode keeps the partial value built so far and EEPROMMode is
                ' left untouched.
                MessageBox.Show(My.Resources.comm_failure_char & Chr(10) & "Colum:" & i & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Next

        EEPROMMode = 0
        ' Same parse on positions 6 to 9; "0010" gives EEPROMMode 16.
        For i = 6 To 9
            If ((rDATA(i) >= &H30) And (rDATA(i) <= &H39)) Or ((rDATA(i) >= &H41) And (rDATA(i) <= &H46)) Or ((rDATA(i) >= &H61) And (rDATA(i) <= &H66)) Then
                EEPROMMode = EEPROMMode * 16 + Convert.ToInt32(Chr(rDATA(i)), 16)
            Else
                MessageBox.Show(My.Resources.comm_failure_char & Chr(10) & "Colum:" & i & Chr(10) & "DATA:" & System.Text.Encoding.GetEncoding(932).GetString(rDATA) & Chr(10), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Next

        Return True
    End Function


End Class
