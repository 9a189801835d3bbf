Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' Map files are UTF-8 text, one "key=value" line each, a person can read and edit them:
    '   type=INJECTION            the type code (DATATYPE_CONST, or ACCELPUMP)
    '   version= model= writedate= savedate= comment=     texts, a line break written \n, a
    '                             backslash \\
    ' then the tables of the type, values with a "." decimal point, separated by spaces:
    '   TableForm  map100 map95 ... map0 (the grid rows, SPDCOLUM values each), and sub1, sub2,
    '              sub3 where SUBFORM_FLAG, SUBFORM2_FLAG, SUBFORM3_FLAG are set
    '   TimingForm map (SPDCOLUM values), camopen, camclose
    '   TempForm   sub2 (SUBFORM2_COLUM values)
    '   pumpForm   accelpump (1 or 0), interval, enrichswitch (1 or 0), pump0 and pump1 (16
    '              values each), enrich (ENRICH_COLUM values)
    ' Every line of the type must be there with its number of values, or the file is refused.

    ''' <summary>
    ''' Opens a map file (create False) or a new empty map named after filename (create True) in
    ''' the editor of the type its extension names. mode and map are as every caller passes them
    ''' ("CREATE", 0). An unknown extension, a missing or malformed file says so and returns False.
    ''' </summary>
    Public Function loadMAP(ByVal filename As String, ByVal create As Boolean, ByVal mode As String, ByVal map As Integer) As Boolean
        Dim ext As String = System.IO.Path.GetExtension(filename).ToLowerInvariant()
        Dim dtype As Integer = Array.IndexOf(MAP_EXT, ext)
        If dtype < 0 AndAlso ext <> PUMP_EXT Then
            MessageBox.Show(String.Format(My.Resources.file_unknown_type, filename), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        Dim code As String = If(dtype < 0, "ACCELPUMP", DATATYPE_CONST(dtype))
        Dim name As String = System.IO.Path.GetFileName(filename)
        Dim fullpath As String = If(create, "", System.IO.Path.GetFullPath(filename))
        Dim open As Action
        Try
            ' d stays Nothing for a new map: every text is then "" and every value 0.
            Dim d As Dictionary(Of String, String) = If(create, Nothing, mapFileRead(filename, code))
            Dim version As String = fileText(d, "version"), model As String = fileText(d, "model")
            Dim writedate As String = fileText(d, "writedate"), savedate As String = fileText(d, "savedate")
            Dim comment As String = fileText(d, "comment")
            If dtype < 0 Then
                Dim pumpdata(2, 16) As Decimal
                Dim enrichdata(ModelSetting.ENRICH_COLUM) As Decimal
                For r As Integer = 0 To 1
                    Dim row() As Decimal = fileValues(d, "pump" & r, 16)
                    For i As Integer = 0 To 15
                        pumpdata(r, i) = row(i)
                    Next
                Next
                Array.Copy(fileValues(d, "enrich", ModelSetting.ENRICH_COLUM), enrichdata, ModelSetting.ENRICH_COLUM)
                Dim pumpSwitch As Boolean = fileValues(d, "accelpump", 1)(0) <> 0
                Dim between As Decimal = fileValues(d, "interval", 1)(0)
                Dim enrichSwitch As Boolean = fileValues(d, "enrichswitch", 1)(0) <> 0
                open = Sub() pumpForm_Create(pumpdata, enrichdata, pumpSwitch, between, enrichSwitch, code, name, fullpath, writedate, savedate, version, model, comment)
            ElseIf dtype = 5 Then
                Dim maindata(SPDCOLUM(dtype)) As Decimal
                Array.Copy(fileValues(d, "map", SPDCOLUM(dtype)), maindata, SPDCOLUM(dtype))
                Dim camopen As Decimal = fileValues(d, "camopen", 1)(0)
                Dim camclose As Decimal = fileValues(d, "camclose", 1)(0)
                If Math.Abs(camopen) > 180 OrElse Math.Abs(camclose) > 180 Then Throw New FormatException("camopen/camclose: -180..180")
                open = Sub() timingForm_Create(maindata, camopen, camclose, dtype, code, name, fullpath, writedate, savedate, version, model, comment)
            ElseIf dtype = 4 OrElse dtype = 7 OrElse dtype = 8 Then
                Dim subdata2(SUBFORM2_COLUM(dtype)) As Decimal
                Array.Copy(fileValues(d, "sub2", SUBFORM2_COLUM(dtype)), subdata2, SUBFORM2_COLUM(dtype))
                open = Sub() tempForm_Create(subdata2, dtype, code, name, fullpath, writedate, savedate, version, model, comment)
            Else
                ' Grid order, as readMap1 passes it: column x, row y where row 0 is 100% throttle.
                Dim mapdata(SPDCOLUM(dtype), 20) As Decimal
                For y As Integer = 0 To 20
                    Dim row() As Decimal = fileValues(d, "map" & (100 - y * 5), SPDCOLUM(dtype))
                    For x As Integer = 0 To SPDCOLUM(dtype) - 1
                        mapdata(x, y) = row(x)
                    Next
                Next
                Dim subdata(SUBFORM_COLUM(dtype)), subdata2(SUBFORM2_COLUM(dtype)), subdata3(SUBFORM3_COLUM(dtype)) As Decimal
                If ModelSetting.SUBFORM_FLAG(dtype) Then Array.Copy(fileValues(d, "sub1", SUBFORM_COLUM(dtype)), subdata, SUBFORM_COLUM(dtype))
                If ModelSetting.SUBFORM2_FLAG(dtype) Then Array.Copy(fileValues(d, "sub2", SUBFORM2_COLUM(dtype)), subdata2, SUBFORM2_COLUM(dtype))
                If ModelSetting.SUBFORM3_FLAG(dtype) Then Array.Copy(fileValues(d, "sub3", SUBFORM3_COLUM(dtype)), subdata3, SUBFORM3_COLUM(dtype))
                open = Sub() tableForm_Create(mapdata, subdata, subdata2, subdata3, dtype, code, name, fullpath, writedate, savedate, version, model, comment)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.file_read_error, filename, ex.Message), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        open()
        ' The Open command adds the path to the recent list before loading; a file that loads
        ' keeps the list for the next start.
        If Not create Then rememberRecentFiles()
        Return True
    End Function

    ''' <summary>
    ''' Saves an editor (TableForm, TimingForm, pumpForm or TempForm) to its file; saveAs, or no
    ''' full path yet, asks for the path first.
    ''' </summary>
    Public Function SaveMapFile(ByVal childFrm As Form, ByVal saveAs As Boolean) As Boolean
        Dim o As Object = childFrm
        Dim path As String = o.fullpathname
        If saveAs OrElse path = "" Then
            Dim ext As String = If(TypeOf childFrm Is pumpForm, PUMP_EXT, MAP_EXT(CInt(o.dataType)))
            Dim label As String = If(TypeOf childFrm Is pumpForm, PUMP_NAME & " data file", MAP_NAME(CInt(o.dataType)) & "MAP data file")
            Dim dialog As New SaveFileDialog
            dialog.Filter = label & "(*" & ext & ")|*" & ext
            dialog.DefaultExt = ext
            dialog.AddExtension = True
            dialog.FileName = o.filename
            Dim answer As DialogResult = dialog.ShowDialog()
            path = dialog.FileName
            dialog.Dispose()
            If answer <> DialogResult.OK Then Return False
        End If
        Return WriteMapFile(childFrm, path)
    End Function

    ''' <summary>
    ''' Writes an editor's map to path (the format above), then stamps its savedate, takes path as
    ''' its file, marks it saved and puts path at the top of the recent list.
    ''' </summary>
    Public Function WriteMapFile(ByVal childFrm As Form, ByVal path As String) As Boolean
        Dim o As Object = childFrm
        Dim savedate As String = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
        Dim sb As New System.Text.StringBuilder
        Dim dtype As Integer = If(TypeOf childFrm Is pumpForm, -1, CInt(o.dataType))
        sb.AppendLine("type=" & If(dtype < 0, "ACCELPUMP", DATATYPE_CONST(dtype)))
        sb.AppendLine("version=" & fileEscape(o.version))
        sb.AppendLine("model=" & fileEscape(o.model))
        sb.AppendLine("writedate=" & fileEscape(o.writedate))
        sb.AppendLine("savedate=" & savedate)
        sb.AppendLine("comment=" & fileEscape(o.comment))
        If TypeOf childFrm Is TableForm Then
            ' The grid holds the edits; the sub tables are edited in their arrays.
            Dim grid As DataGridView = DirectCast(childFrm, TableForm).DataGridViewUserControl1
            For y As Integer = 0 To 20
                Dim row As Integer = y
                sb.AppendLine("map" & (100 - y * 5) & "=" & fileJoin(SPDCOLUM(dtype), Function(x) grid(x, row).Value))
            Next
            If ModelSetting.SUBFORM_FLAG(dtype) Then sb.AppendLine("sub1=" & fileJoin(SUBFORM_COLUM(dtype), Function(i) o.subdata(i)))
            If ModelSetting.SUBFORM2_FLAG(dtype) Then sb.AppendLine("sub2=" & fileJoin(SUBFORM2_COLUM(dtype), Function(i) o.subdata2(i)))
            If ModelSetting.SUBFORM3_FLAG(dtype) Then sb.AppendLine("sub3=" & fileJoin(SUBFORM3_COLUM(dtype), Function(i) o.subdata3(i)))
        ElseIf TypeOf childFrm Is TimingForm Then
            ' Row 0 of the grid and the cam angles, as WriteTimingData reads them.
            Dim grid As DataGridView = DirectCast(childFrm, TimingForm).DataGridViewUserControl1
            sb.AppendLine("map=" & fileJoin(SPDCOLUM(dtype), Function(x) grid(x, 0).Value))
            sb.AppendLine("camopen=" & fileJoin(1, Function(i) o.openCamAngle))
            sb.AppendLine("camclose=" & fileJoin(1, Function(i) o.closeCamAngle))
        ElseIf TypeOf childFrm Is TempForm Then
            sb.AppendLine("sub2=" & fileJoin(SUBFORM2_COLUM(dtype), Function(i) o.subdata2(i)))
        Else
            sb.AppendLine("accelpump=" & If(o.accelpumpSwitch, "1", "0"))
            sb.AppendLine("interval=" & fileJoin(1, Function(i) o.accelpumpBetween))
            sb.AppendLine("enrichswitch=" & If(o.enrichSwitch, "1", "0"))
            sb.AppendLine("pump0=" & fileJoin(16, Function(i) o.pumpdata(0, i)))
            sb.AppendLine("pump1=" & fileJoin(16, Function(i) o.pumpdata(1, i)))
            sb.AppendLine("enrich=" & fileJoin(ModelSetting.ENRICH_COLUM, Function(i) o.enrichdata(i)))
        End If
        Try
            System.IO.File.WriteAllText(path, sb.ToString(), New System.Text.UTF8Encoding(False))
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.file_write_error, path, ex.Message), My.Resources.messagebox_error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        o.savedate = savedate
        o.fullpathname = path
        o.filename = System.IO.Path.GetFileName(path)
        o.saveFlag = True
        mruList.AddItem(path)
        rememberRecentFiles()
        Return True
    End Function

    ' A recent-files menu item opens its path.
    Private Sub mruList_MRUItemClicked(ByVal sender As Object, ByVal path As String) Handles mruList.MRUItemClicked
        loadMAP(path, False, "CREATE", 0)
    End Sub

    ''' <summary>Puts the recent list kept in My.Settings.recentFiles back into mruList.</summary>
    Public Sub restoreRecentFiles()
        Dim paths() As String = My.Settings.recentFiles.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = paths.Length - 1 To 0 Step -1
            mruList.AddItem(paths(i))
        Next
    End Sub

    Private Sub rememberRecentFiles()
        My.Settings.recentFiles = String.Join("|", mruList.Items)
        My.Settings.Save()
    End Sub

    ''' <summary>Reads the key=value lines of a map file; its type must be code.</summary>
    Private Function mapFileRead(ByVal path As String, ByVal code As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each line As String In System.IO.File.ReadAllLines(path, System.Text.Encoding.UTF8)
            If line.Trim() = "" Then Continue For
            Dim eq As Integer = line.IndexOf("="c)
            If eq < 1 Then Throw New FormatException(line)
            d(line.Substring(0, eq).Trim()) = line.Substring(eq + 1)
        Next
        If fileText(d, "type") <> code Then Throw New FormatException("type " & fileText(d, "type"))
        Return d
    End Function

    Private Function fileText(ByVal d As Dictionary(Of String, String), ByVal key As String) As String
        If d Is Nothing Then Return ""
        If Not d.ContainsKey(key) Then Throw New FormatException(key & " missing")
        Return System.Text.RegularExpressions.Regex.Replace(d(key), "\\([\\nr])", Function(m) If(m.Groups(1).Value = "n", vbLf, If(m.Groups(1).Value = "r", vbCr, "\")))
    End Function

    Private Function fileValues(ByVal d As Dictionary(Of String, String), ByVal key As String, ByVal count As Integer) As Decimal()
        If d Is Nothing Then Return New Decimal(count - 1) {}
        Dim parts() As String = fileText(d, key).Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length <> count Then Throw New FormatException(key & ": " & parts.Length & " / " & count)
        Return parts.Select(Function(s) Decimal.Parse(s, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture)).ToArray()
    End Function

    Private Function fileEscape(ByVal text As String) As String
        Return If(text, "").Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Private Function fileJoin(ByVal count As Integer, ByVal value As Func(Of Integer, Object)) As String
        Return String.Join(" ", Enumerable.Range(0, count).Select(Function(i) CDec(value(i)).ToString(System.Globalization.CultureInfo.InvariantCulture)))
    End Function
End Class
