' Builds the form's per-data-type editing menus and labels its write and verify commands.
' editMenuSet reads the increase and decrease value lists and the magnification list from
' Appsetting for Me.dataType. It builds a separate copy of each list in three places: the Edit
' menu, ContextMenuStrip1 and a toolbar drop-down button. All copies of one list are wired to the
' same click handler. enigmaMenuSet shortens the file name and writes it into the write and verify
' captions. Both read Me.dataType, and enigmaMenuSet also reads filename, so these must be set
' before the calls; editMenuSet only adds items, so calling it twice adds every entry again.
Imports System.Math


Partial Public Class TableForm
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------
    '　メニューセット（増）
    '-------------------------------------------------------------------------
    Public Sub editMenuSet()

        '　データタイプ別　メニュー増値を取得
        Dim sub増 As String() = CType(Appsetting.INCREASEMENU_VALUE(dataType), String())

        ' Both value arrays are read once here and reused by the three loops that follow for each
        ' of them.
        Dim sub減 As String() = CType(Appsetting.DECREASEMENU_VALUE(Me.dataType), String())

        '　テーブル別　編集メニュー（増）追加
        Dim subItem増Add As New ToolStripMenuItem
        ' The submenu header is added even when sub増 is empty; the loop from 0 to -1 then runs
        ' zero times and the header has no children.
        subItem増Add.Text = Appsetting.INCREASEMENU_TEXT(Me.dataType)      '項目名　基本XXに置き換えて使用。
        EditEToolStripMenuItem.DropDownItems.Add(subItem増Add)

        ' A fresh item is created in each of the three loops because a ToolStripItem belongs to
        ' one owner collection at a time, and adding the same item elsewhere would move it out of
        ' the earlier menu.
        For i = 0 To sub増.Count - 1
            Dim subItem増 As New ToolStripMenuItem

            subItem増.Text = sub増(i)
            ' sub増_Click receives the clicked item as sender, and that item's Text is the value
            ' string sub増(i).
            AddHandler subItem増.Click, AddressOf Me.sub増_Click

            '　編集メニューへ項目を追加
            subItem増Add.DropDownItems.Add(subItem増)

        Next

        '　テーブル別　右クリックメニュー（増）追加
        Dim subItem増Add2 As New ToolStripMenuItem
        ' The context-menu header uses the same text as the Edit menu header, so both surfaces
        ' show identical labels.
        subItem増Add2.Text = Appsetting.INCREASEMENU_TEXT(Me.dataType)
        ContextMenuStrip1.Items.Add(subItem増Add2)

        For i = 0 To sub増.Count - 1
            Dim subItem増 As New ToolStripMenuItem

            subItem増.Text = sub増(i)
            AddHandler subItem増.Click, AddressOf Me.sub増_Click

            subItem増Add2.DropDownItems.Add(subItem増)

        Next

        '　テーブル別　ボタン（増）追加
        IncreaseToolStripDropDownButton.Text = Appsetting.INCREASEMENU_TEXT(Me.dataType)

        For i = 0 To sub増.Count - 1
            Dim subItem増 As New ToolStripMenuItem

            subItem増.Text = sub増(i)
            AddHandler subItem増.Click, AddressOf Me.sub増_Click

            '　ボタン　編集メニュー（増）追加　【ボタン】
            IncreaseToolStripDropDownButton.DropDownItems.Add(subItem増)

        Next

        '　テーブル別　編集メニュー（減）追加
        Dim subItem減Add As New ToolStripMenuItem
        ' The decrease side mirrors the increase side exactly, using DECREASEMENU_TEXT, sub減 and
        ' sub減_Click.
        subItem減Add.Text = Appsetting.DECREASEMENU_TEXT(Me.dataType)      '項目名　基本XXに置き換えて使用。
        EditEToolStripMenuItem.DropDownItems.Add(subItem減Add)

        For i = 0 To sub減.Count - 1
            Dim subItem減 As New ToolStripMenuItem

            subItem減.Text = sub減(i)
            AddHandler subItem減.Click, AddressOf Me.sub減_Click

            '　編集メニューへ項目を追加
            subItem減Add.DropDownItems.Add(subItem減)

        Next

        '　テーブル別（減）追加
        Dim subItem減Add2 As New ToolStripMenuItem
        subItem減Add2.Text = Appsetting.DECREASEMENU_TEXT(Me.dataType)

        '　テーブル別　右クリックメニュー（減）追加
        ContextMenuStrip1.Items.Add(subItem減Add2)

        For i = 0 To sub減.Count - 1
            Dim subItem減 As New ToolStripMenuItem

            subItem減.Text = sub減(i)
            AddHandler subItem減.Click, AddressOf Me.sub減_Click

            subItem減Add2.DropDownItems.Add(subItem減)

        Next

        '　テーブル別　ボタン（減）追加
        DecreaseToolStripDropDownButton.Text = Appsetting.DECREASEMENU_TEXT(Me.dataType)

        For i = 0 To sub減.Count - 1
            Dim subItem減 As New ToolStripMenuItem

            subItem減.Text = sub減(i)
            AddHandler subItem減.Click, AddressOf Me.sub減_Click

            '　ボタン　編集メニュー（減）追加　【ボタン】
            DecreaseToolStripDropDownButton.DropDownItems.Add(subItem減)

        Next

        ' Data types 2 and 3 get no magnification feature at all: the button is hidden and no
        ' magnification items are created. Every other value builds three copies from
        ' Appsetting.magnificationsMenu.
        Select Case Me.dataType

            Case 2  '　MAP1−2	SparkAdvanceZonesの場合
                '　拡大率機能	なし
                MagnificationsToolStripDropDownButton.Visible = False
            Case 3  '　MAP1−3	VEの場合
                '　拡大率機能	なし
                MagnificationsToolStripDropDownButton.Visible = False
            Case Else

                '　拡大率機能

                Dim subItem拡大率Add As New ToolStripMenuItem
                subItem拡大率Add.Text = My.Resources.menu_magnification      '項目名
                EditEToolStripMenuItem.DropDownItems.Add(subItem拡大率Add)

                For i = 0 To Appsetting.magnificationsMenu.Count - 1

                    Dim subItem拡大率Add2 As New ToolStripMenuItem
                    subItem拡大率Add2.Text = Appsetting.magnificationsMenu(i)
                    ' All magnification items in the Edit menu, the context menu and the button
                    ' share sub倍率変更_Click.
                    AddHandler subItem拡大率Add2.Click, AddressOf Me.sub倍率変更_Click

                    '　編集メニューへ項目を追加
                    subItem拡大率Add.DropDownItems.Add(subItem拡大率Add2)

                Next


                Dim subItem拡大率Add3 As New ToolStripMenuItem
                subItem拡大率Add3.Text = My.Resources.menu_magnification      '項目名
                ContextMenuStrip1.Items.Add(subItem拡大率Add3)

                For i = 0 To Appsetting.magnificationsMenu.Count - 1

                    Dim subItem拡大率Add4 As New ToolStripMenuItem
                    subItem拡大率Add4.Text = Appsetting.magnificationsMenu(i)
                    AddHandler subItem拡大率Add4.Click, AddressOf Me.sub倍率変更_Click
                    subItem拡大率Add3.DropDownItems.Add(subItem拡大率Add4)

                Next

                MagnificationsToolStripDropDownButton.Text = My.Resources.menu_magnification      '項目名
                ' The button is explicitly enabled and made visible here, the reverse of what
                ' cases 2 and 3 do.
                MagnificationsToolStripDropDownButton.Enabled = True
                MagnificationsToolStripDropDownButton.Visible = True

                For i = 0 To Appsetting.magnificationsMenu.Count - 1

                    Dim subItem拡大率Add5 As New ToolStripMenuItem
                    subItem拡大率Add5.Text = Appsetting.magnificationsMenu(i)
                    AddHandler subItem拡大率Add5.Click, AddressOf Me.sub倍率変更_Click

                    '　ボタン　倍率メニュー追加　【ボタン】
                    Me.MagnificationsToolStripDropDownButton.DropDownItems.Add(subItem拡大率Add5)

                Next


        End Select


        '　テーブル別　編集メニュー（補完）追加
        Dim o補完 As New ToolStripMenuItem
        ' The completion group goes only into ContextMenuStrip1. Its three items reuse the Click
        ' handlers of the corner, rpm and TPS toolbar buttons.
        o補完.Text = My.Resources.menu_completion

        '　テーブル別　編集メニュー（角）追加
        Dim subItem角 As New ToolStripMenuItem
        subItem角.Text = My.Resources.menu_completion_corner
        AddHandler subItem角.Click, AddressOf Me.ComplementCornerToolStripButton_Click

        '　テーブル別　編集メニュー（rpm方向）追加
        Dim subItemrpm As New ToolStripMenuItem
        subItemrpm.Text = My.Resources.menu_completion_rpm
        AddHandler subItemrpm.Click, AddressOf Me.ComplementRpmToolStripButton_Click

        '　テーブル別　編集メニュー（TPS方向）追加
        Dim subItemTPS As New ToolStripMenuItem
        subItemTPS.Text = My.Resources.menu_completion_tps
        AddHandler subItemTPS.Click, AddressOf Me.ComplementTpsToolStripButton_Click

        '　右クリックメニュー　編集メニュー(補完)追加　【右クリックメニュー】
        ContextMenuStrip1.Items.Add(o補完)

        '　右クリックメニュー　補完メニュー追加　【右クリックメニュー】
        o補完.DropDownItems.Add(subItem角)
        o補完.DropDownItems.Add(subItemrpm)
        o補完.DropDownItems.Add(subItemTPS)

        ' The round item is added only when dataType is 0 or 1. Other types get no rounding entry
        ' in the context menu.
        If Me.dataType = 0 Or Me.dataType = 1 Then
            Dim subItemRound As New ToolStripMenuItem
            subItemRound.Text = My.Resources.menu_round      '項目名
            AddHandler subItemRound.Click, AddressOf Me.RoundToolStripButton_Click

            '　右クリックメニュー　四捨五入メニュー追加　【右クリックメニュー】
            ContextMenuStrip1.Items.Add(subItemRound)

        End If


    End Sub

    '-------------------------------------------------------------------------
    '　　メニュー書込
    '-------------------------------------------------------------------------
    Public Sub enigmaMenuSet()

        '　VER初期化
        Dim Ver As String = ""
        ' Ver stays empty unless this data type's MAP_BANK_1 entry is nonzero. Ver is appended to
        ' the end of every caption.
        If Appsetting.MAP_BANK_1(Me.dataType) <> 0 Then
            Ver = "..."
        End If

        '　/　VER追加
        Dim filenameStr As String = ""
        ' filenameStr2 holds the shortened display name used in every caption.
        Dim filenameStr2 As String = ""


        '　ファイル名がデフォルトの場合
        If filename = "" Then
            '　マップ名
            filenameStr = Appsetting.MAP_NAME(Me.dataType) & My.Resources.newmapname

        Else
            '　ファイル名
            filenameStr = filename

        End If

        '　文字列が10字を超える場合、10字に圧縮
        If filenameStr.Length > 10 Then

            ' The length check guarantees Substring(0, 10) is in range. For example,
            ' "ExampleMapFile" (14 characters) becomes "ExampleMap...", while a name of exactly 10
            ' characters is kept unchanged.
            filenameStr2 = filenameStr.Substring(0, 10) & "..."
        Else

            filenameStr2 = filenameStr

        End If


        '　メニュー書込(Ever)
        '　ボタン書込
        WriteToolStripMenuItem.Text = filenameStr2 & " - " & Appsetting.ENIGMAMENU_TITLE(Me.dataType) & " " & My.Resources.title_data_write & Ver
        ' The tooltip shows the full file name that the caption shortens.
        WriteToolStripMenuItem.ToolTipText = filenameStr

        ' The toolbar button repeats the menu item's caption string, built again from the same
        ' parts.
        WriteToolStripButton.Text = filenameStr2 & " - " & Appsetting.ENIGMAMENU_TITLE(Me.dataType) & " " & My.Resources.title_data_write & Ver

        '　メニュー検証
        '　ボタン検証
        VerifyToolStripMenuItem.Text = filenameStr2 & " - " & Appsetting.ENIGMAMENU_TITLE(Me.dataType) & " " & My.Resources.title_data_verify & Ver
        ' As with the write item, the verify tooltip carries the unshortened name.
        VerifyToolStripMenuItem.ToolTipText = filenameStr

        VerifyToolStripButton.Text = filenameStr2 & " - " & Appsetting.ENIGMAMENU_TITLE(Me.dataType) & " " & My.Resources.title_data_verify & Ver
    End Sub
End Class
