''' <summary>Sub table 2 (subdata2, SUBFORM2_*), for example the temperature correction.</summary>
Public Class SubTable2Form
    Inherits SubTableForm

    Public Sub New(ByVal table As TableForm)
        ' Every setting is indexed by the table's dataType. The Y limits come from ModelSetting,
        ' the rest from Appsetting, and the last argument is the point-adjust complement.
        MyBase.New(table, table.subdata2, Appsetting.SUBFORM2_TITLE(table.dataType), Appsetting.SUBFORM2_COLUM(table.dataType), Appsetting.SUBFORM2_RESOLUTION(table.dataType), Appsetting.SUBFORM2_XMIN(table.dataType),
                   ModelSetting.SUBFORM2_Y_MIN(table.dataType), ModelSetting.SUBFORM2_Y_MAX(table.dataType), Appsetting.SUBFORM2_POINTADJUST_COMPLEMENT(table.dataType))
    End Sub
End Class
