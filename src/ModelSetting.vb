''' <summary>
''' Limits of the values of each data type (indexed by dtype 0-8, as Appsetting) and of the pump
''' and enrich tables, and which sub tables a type has.
''' </summary>
Public Module ModelSetting
    Public ReadOnly VALUE_MAX() As Decimal = {50, 20, 60, 20, 300, 720, 60, 5, 50}
    Public ReadOnly VALUE_MIN() As Decimal = {-50, 0, -10, -20, 0, 0, 0, 0, -50}
    Public ReadOnly SUBFORM_FLAG() As Boolean = {False, False, True, False, False, False, False, False, False}
    Public ReadOnly SUBFORM2_FLAG() As Boolean = {False, True, True, False, True, False, False, True, True}
    Public ReadOnly SUBFORM3_FLAG() As Boolean = {False, True, False, False, False, False, False, False, False}
    Public ReadOnly SUBFORM_Y_MAX() As Decimal = {0, 0, 10, 0, 0, 0, 0, 0, 0}
    Public ReadOnly SUBFORM_Y_MIN() As Decimal = {0, 0, 0, 0, 0, 0, 0, 0, 0}
    Public ReadOnly SUBFORM2_Y_MAX() As Decimal = {0, 50, 10, 0, 300, 0, 0, 5, 50}
    Public ReadOnly SUBFORM2_Y_MIN() As Decimal = {0, -50, -10, 0, 0, 0, 0, 0, -50}
    Public ReadOnly SUBFORM3_Y_MAX() As Decimal = {0, 50, 0, 0, 0, 0, 0, 0, 0}
    Public ReadOnly SUBFORM3_Y_MIN() As Decimal = {0, -50, 0, 0, 0, 0, 0, 0, 0}
    ' Pump rows: 0 the squirt amount, 1 the squirt duration, both in raw controller units.
    Public ReadOnly PUMPFORM_Y_MAX() As Decimal = {1000, 1000}
    Public ReadOnly PUMPFORM_Y_MIN() As Decimal = {0, 0}
    Public ReadOnly ENRICH_COLUM As Integer = 16
    Public ReadOnly ENRICHFORM_Y_MAX As Decimal = 100
    Public ReadOnly ENRICHFORM_Y_MIN As Decimal = 0
End Module
