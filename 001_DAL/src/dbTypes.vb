''' <summary>
''' Storage kinds as integers, numbered from zero in declared order.
''' </summary>
Public Enum dbTypes As Integer
    int = 0
    varchar
    varcharMax
    bool
    serialized
    encrypted
    datetime
    streamBinayFile
    float
    [long]
End Enum
