''' <summary>
''' Sub table 3 (subdata3, SUBFORM3_*), for example the voltage correction. It has no complement
''' setting, so its step is 1 / SUBFORM3_POINTADJUST, the resolution it is stored with.
''' </summary>
Public Class SubTable3Form
    Inherits SubTableForm

    Public Sub New(ByVal table As TableForm)
        MyBase.New(table, table.subdata3, Appsetting.SUBFORM3_TITLE(table.dataType), Appsetting.SUBFORM3_COLUM(table.dataType), Appsetting.SUBFORM3_RESOLUTION(table.dataType), Appsetting.SUBFORM3_XMIN(table.dataType),
                   ModelSetting.SUBFORM3_Y_MIN(table.dataType), ModelSetting.SUBFORM3_Y_MAX(table.dataType), Appsetting.SUBFORM3_POINTADJUST(table.dataType))
    End Sub
End Class
