' Handles the New and Open menu commands of an MDI parent form and builds the child editor windows
' for map data. New asks for a data type and maps the chosen type string to an extension. It then
' asks for a file name with that extension and passes it to loadMAP in create mode. Open builds a
' list of type filters, adds the chosen file to the MRU menu and passes it to loadMAP with the
' create flag off. The four child-building methods copy loaded data and file details onto a new
' TableForm, pumpForm, TimingForm or TempForm child and show it. appMode decides which ignition
' filter Open offers, and the last successful filter choice is kept in settings.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, the Open dialog offers the MAP_EXT(2) filter in its eighth slot, otherwise
    ''' MAP_EXT(3); nothing else here reads it.
    ''' </summary>
    Public appMode As Boolean

    Public WithEvents mruList As CMRmedia.MRUMenu

    '新規作成で処理を分岐する
    Private Sub NewNToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewNToolStripMenuItem.Click
        Dim retstring As String

        'タイプ選択ダイアログの生成
        Dim f As NewMapTypeForm = New NewMapTypeForm
        ' If the dialog is cancelled, retstring stays Nothing and no Case below matches, so
        ' nothing is created; an unrecognised string behaves the same way.
        retstring = Nothing

        '選択されれた場合の処理
        If f.ShowDialog() = DialogResult.OK Then
            retstring = f.result
        End If
        f.Dispose()

        'タイプ代入
        Select Case retstring
            Case "INJECTIONADJ"
                createMap(0)
            Case "INJECTION"
                createMap(1)
            Case "IGNITION"
                createMap(2)
            Case "IGNITIONADJ"
                createMap(3)
            Case "ACCELPUMP"
                createPump()
            Case "INJECTIONRATE"
                createTemp(4)
            Case "INJECTIONTIMING"
                createInjectionTiming(5)
            Case "IGNITIONLIMIT"
                createMap(6)
            Case "DEADTIME"
                createTemp(7)
            Case "INTAKEAIR"
                createTemp(8)
        End Select
    End Sub

    ''' <summary>
    ''' dtype has no declared type, so it arrives as Object and is used only as a MAP_EXT index. The
    ''' four create methods differ only in the extension they give the dialog; each calls loadMAP
    ''' with True, "CREATE" and 0.
    ''' </summary>
    Public Sub createMap(ByVal dtype)

        '空データの作成
        'Createは空にした場合の引数
        Dim f As NewFileNameForm = New NewFileNameForm
        f.extension = MAP_EXT(dtype)
        f.ShowDialog()
        f.Dispose()

        ' VB string comparison treats Nothing as equal to "", so an unset filename after a
        ' cancelled name dialog also skips loadMAP.
        If f.filename <> "" Then
            ' True marks a new empty file, against the False that the Open handler passes for an
            ' existing one.
            loadMAP(f.filename, True, "CREATE", 0)
        End If
    End Sub

    Public Sub createPump()
        '空データの作成
        'Createは空にした場合の引数
        Dim f As NewFileNameForm = New NewFileNameForm
        f.extension = PUMP_EXT
        f.ShowDialog()
        f.Dispose()

        If f.filename <> "" Then
            loadMAP(f.filename, True, "CREATE", 0)
        End If
    End Sub


    Public Sub createInjectionTiming(ByVal dtype)
        '空データの作成
        'Createは空にした場合の引数
        Dim f As NewFileNameForm = New NewFileNameForm
        f.extension = MAP_EXT(dtype)
        f.ShowDialog()
        f.Dispose()

        If f.filename <> "" Then
            loadMAP(f.filename, True, "CREATE", 0)
        End If

    End Sub

    Public Sub createTemp(ByVal dtype)
        '空データの作成
        'Createは空にした場合の引数
        Dim f As NewFileNameForm = New NewFileNameForm
        f.extension = MAP_EXT(dtype)
        f.ShowDialog()
        f.Dispose()

        If f.filename <> "" Then
            loadMAP(f.filename, True, "CREATE", 0)
        End If
    End Sub

    '標準Mapフォーム生成
    Private Sub tableForm_Create(ByVal maindata As Array, ByVal subdata As Array, ByVal subdata2 As Array, ByVal subdata3 As Array, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String)
        ' Builds a standard map child. The three sub arrays and the file details are copied onto
        ' the form unchanged.
        Dim tableFrm As New TableForm()

        ' All properties are assigned before Show, so they are already in place when the child's
        ' Load event runs on its first show.
        tableFrm.MdiParent = Me
        tableFrm.maindata = maindata
        tableFrm.subdata = subdata
        tableFrm.subdata2 = subdata2
        tableFrm.subdata3 = subdata3
        tableFrm.dataType = datatype
        tableFrm.typestring = typestring
        tableFrm.filename = filename
        tableFrm.fullpathname = fullpathname
        tableFrm.writedate = writedate
        tableFrm.savedate = savedate
        tableFrm.version = version
        tableFrm.model = model
        tableFrm.comment = comment

        ' Every open child is set back to Normal before the new one is shown, so the new window
        ' does not open maximized over the others.
        For Each f As Form In Me.MdiChildren
            f.WindowState = FormWindowState.Normal
        Next
        tableFrm.Show()
        tableFrm.Activate()

    End Sub

    '加速ポンプ
    Private Sub pumpForm_Create(ByVal pumpdata As Array, ByVal enrichdata As Array, ByVal switch As Boolean, ByVal between As Decimal, ByVal enrichSwitch As Boolean, ByVal datatype As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String)
        ' pumpForm takes datatype as a String, unlike the Integer dataType used by the other three
        ' children.
        Dim pumpFrm As New pumpForm()

        pumpFrm.MdiParent = Me
        pumpFrm.pumpdata = pumpdata
        pumpFrm.accelpumpSwitch = switch
        pumpFrm.accelpumpBetween = between
        pumpFrm.enrichSwitch = enrichSwitch
        pumpFrm.filename = filename
        pumpFrm.fullpathname = fullpathname
        pumpFrm.writedate = writedate
        pumpFrm.savedate = savedate
        pumpFrm.version = version
        pumpFrm.model = model
        pumpFrm.comment = comment
        pumpFrm.datatype = datatype
        pumpFrm.enrichdata = enrichdata

        For Each f As Form In Me.MdiChildren
            f.WindowState = FormWindowState.Normal
        Next
        pumpFrm.Show()
        pumpFrm.Activate()

    End Sub

    '噴射時期
    Private Sub timingForm_Create(ByVal maindata As Array, ByVal camopen As Decimal, ByVal camclose As Decimal, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String)
        Dim timingFrm As New TimingForm()

        timingFrm.MdiParent = Me
        timingFrm.maindata = maindata
        ' Both cam angles arrive as Decimal and are stored under the form's own open and close
        ' names; the parameter order is open, then close.
        timingFrm.closeCamAngle = camclose
        timingFrm.openCamAngle = camopen
        timingFrm.dataType = datatype
        timingFrm.typestring = typestring
        timingFrm.filename = filename
        timingFrm.fullpathname = fullpathname
        timingFrm.writedate = writedate
        timingFrm.savedate = savedate
        timingFrm.version = version
        timingFrm.model = model
        timingFrm.comment = comment

        For Each f As Form In Me.MdiChildren
            f.WindowState = FormWindowState.Normal
        Next
        timingFrm.Show()
        timingFrm.Activate()

    End Sub

    '一次元データ用
    Private Sub tempForm_Create(ByVal subdata2 As Array, ByVal datatype As Integer, ByVal typestring As String, ByVal filename As String, ByVal fullpathname As String, ByVal writedate As String, ByVal savedate As String, ByVal version As String, ByVal model As String, ByVal comment As String)
        ' Builds the child for one-dimensional data. Only subdata2 is passed in, with no maindata.
        Dim tempFrm As New TempForm()

        tempFrm.MdiParent = Me
        tempFrm.subdata2 = subdata2
        tempFrm.dataType = datatype
        tempFrm.typestring = typestring
        tempFrm.filename = filename
        tempFrm.fullpathname = fullpathname
        tempFrm.writedate = writedate
        tempFrm.savedate = savedate
        tempFrm.version = version
        tempFrm.model = model
        tempFrm.comment = comment

        For Each f As Form In Me.MdiChildren
            f.WindowState = FormWindowState.Normal
        Next
        tempFrm.Show()
        tempFrm.Activate()

    End Sub

    '********************************************************************************
    '各Mapデータファイルオープン

    Private Sub OpenOToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenOToolStripMenuItem.Click

        Dim myopenfile As New OpenFileDialog
        myopenfile.Title = My.Resources.openfileform_title
        ' Filter entries are added in the order 0, 7, 1, pump, 4, 8, 5, then 2 or 3, then all
        ' files. FilterIndex counts positions in this list from 1 and is not the MAP_EXT index,
        ' e.g. the pump entry is 4 and "all file" is 9.
        myopenfile.Filter = "ENIGMA " & MAP_NAME(0) & "MAP data file(*" & MAP_EXT(0) & ")|*" & MAP_EXT(0)
        myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(7) & "MAP data file(*" & MAP_EXT(7) & ")|*" & MAP_EXT(7)
        myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(1) & "MAP data file(*" & MAP_EXT(1) & ")|*" & MAP_EXT(1)
        myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & PUMP_NAME & " data file(*" & PUMP_EXT & ")|*" & PUMP_EXT
        myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(4) & "MAP data file(*" & MAP_EXT(4) & ")|*" & MAP_EXT(4)
        myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(8) & "MAP data file(*" & MAP_EXT(8) & ")|*" & MAP_EXT(8)
        myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(5) & "MAP data file(*" & MAP_EXT(5) & ")|*" & MAP_EXT(5)
        ' Slot 8 changes meaning with appMode, so a saved index of 8 selects the MAP_EXT(2) filter
        ' in one mode and MAP_EXT(3) in the other.
        If appMode = True Then
            myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(2) & "MAP data file(*" & MAP_EXT(2) & ")|*" & MAP_EXT(2)
        Else
            myopenfile.Filter = myopenfile.Filter + "|" + "ENIGMA " & MAP_NAME(3) & "MAP data file(*" & MAP_EXT(3) & ")|*" & MAP_EXT(3)
        End If
        myopenfile.Filter = myopenfile.Filter + "|all file(*.*)|*.*"
        '設定保存していればここでFilterIndexを指定する
        Dim fi As Integer = My.Settings.openFilter
        ' FilterIndex starts at 1, so a stored value of 0 or less is raised to 1, the MAP_EXT(0)
        ' filter.
        If fi < 1 Then
            fi = 1
        End If
        myopenfile.FilterIndex = fi

        myopenfile.RestoreDirectory = True
        If myopenfile.ShowDialog() = DialogResult.OK Then
            ' The file enters the recent list before loading is tried, so a file that fails to
            ' load still appears there.
            mruList.AddItem(myopenfile.FileName)

            Dim result_tmp As Boolean = loadMAP(myopenfile.FileName, False, "CREATE", 0)

            ' Only a successful load updates and saves the filter choice, so a failed open keeps
            ' the previous default for next time.
            If result_tmp Then
                '選択されたFilterIndexを取得する
                My.Settings.openFilter = myopenfile.FilterIndex

                '設定を保存する
                My.Settings.Save()
            End If
        End If
    End Sub
End Class
