''' <summary>Column type codes of a data sheet as the aggregation tab sorts them.</summary>
Public Enum vmsColType
    key = 1
    prm = 2
    fact = 3
End Enum

''' <summary>Output kinds, compared with the output-kind combo's index (0 table, 1 view, 2 none).</summary>
Public Enum vmsOutputDbType
    Memory = 2
End Enum

Public Enum DBOutput
    outputArrowServer = 2
End Enum

Public Enum DbType
    View = 1
End Enum

''' <summary>Statistics of the aggregation grid, by its column index.</summary>
Public Enum AggFunct
    cnt = 1
    sumv = 2
    avg = 3
    varp = 4
    min = 5
    max = 6
    sumSP = 7
End Enum

''' <summary>How a node of the data tree is coloured.</summary>
Public Enum EnumActiveState
    UnActive = -1
    Active = 0
    HealthCheck = 1
End Enum

Public Class clsCommon
    Public Enum etype
        IsString = 1
    End Enum
End Class

Namespace dataHandling
    Public Class DataSheetCommon
        ''' <summary>Column type codes: 1 string; a date column's code lies above the numeric ones.</summary>
        Public Enum EnumColType
            IsCharType = 1
            IsDateType = 4
        End Enum
    End Class
End Namespace
