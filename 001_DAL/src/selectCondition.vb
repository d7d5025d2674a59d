''' <summary>
''' Holds one term of a query filter: a column name, an operator, one typed value, how it joins the
''' previous term (AND or OR) and whether it opens or closes a parenthesis. Constructors come in
''' pairs for each value type: String, Integer, Date and Object. The short form joins with AND and
''' has no parentheses, while the long form takes both. Object values are stored as
''' serializer.objectToString text, and the overloads with an encrypted flag also pass that text
''' through Encrypt.EncryptText.
''' </summary>
Public Class selectCondition
    ''' <summary>
    ''' No constructor sets conditionLong or conditionFloat, so they keep their MinValue marker
    ''' unless assigned through the property.
    ''' </summary>
    Public Property conditionLong As Long = Int64.MinValue
    Public Property operatorToUse As operatorEnum
    ''' <summary>
    ''' Int32.MinValue, Int64.MinValue and Double.MinValue mark a numeric value that was not given.
    ''' </summary>
    Public Property conditionInt As Integer = Int32.MinValue
    Public Property conditionFloat As Double = Double.MinValue
    Public Property conditionString As String
    Public Property conditionDate As Date
    Public Property conditionSerielizedObject As String
    Public Property conditionEncryptedObject As String
    Public Property name As String
    Public Enum operatorEnum
        equals
        greaterThan
        smallerThan
        beginsWith
        endsWith
        contains
    End Enum

    Public Enum AndOrOrenum
        ANDvalue
        ORvalue
    End Enum

    Public Property ANDorOR As AndOrOrenum
    Public Property beginsParenthesis As Boolean = False
    Public Property endsParenthesis As Boolean = False

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As String)
        operatorToUse = _operator
        conditionString = _condition
        name = _name
        ' These resets repeat the property initializers, which have already run, so every numeric
        ' field reads as not given.
        conditionFloat = Double.MinValue
        conditionInt = Int32.MinValue
        conditionLong = Int64.MinValue
        ANDorOR = AndOrOrenum.ANDvalue
    End Sub

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As String, pAndOrOr As AndOrOrenum, Optional ByVal pBeginsParenthesis As Boolean = False, Optional pEndsWithParentesis As Boolean = False)
        operatorToUse = _operator
        conditionString = _condition
        conditionFloat = Double.MinValue
        conditionInt = Int32.MinValue
        conditionLong = Int64.MinValue
        name = _name
        ANDorOR = pAndOrOr
        beginsParenthesis = pBeginsParenthesis
        endsParenthesis = pEndsWithParentesis
    End Sub

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Integer)
        operatorToUse = _operator
        conditionInt = _condition
        conditionFloat = Double.MinValue
        conditionLong = Int64.MinValue
        name = _name
        ANDorOR = AndOrOrenum.ANDvalue
    End Sub

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Integer, pAndOrOr As AndOrOrenum, Optional ByVal pBeginsParenthesis As Boolean = False, Optional pEndsWithParentesis As Boolean = False)
        operatorToUse = _operator
        conditionInt = _condition
        conditionFloat = Double.MinValue
        conditionLong = Int64.MinValue
        name = _name
        ANDorOR = pAndOrOr
        beginsParenthesis = pBeginsParenthesis
        endsParenthesis = pEndsWithParentesis
    End Sub

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Date)
        operatorToUse = _operator
        conditionDate = _condition
        name = _name
        conditionFloat = Double.MinValue
        conditionInt = Int32.MinValue
        conditionLong = Int64.MinValue
        ANDorOR = AndOrOrenum.ANDvalue
    End Sub

    ''' <summary>
    ''' The numeric fields are not reset here, but they still hold their MinValue markers from the
    ''' initializers, and conditionString stays Nothing.
    ''' </summary>
    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Date, pAndOrOr As AndOrOrenum, Optional ByVal pBeginsParenthesis As Boolean = False, Optional pEndsWithParentesis As Boolean = False)
        operatorToUse = _operator
        conditionDate = _condition
        name = _name
        ANDorOR = pAndOrOr
        beginsParenthesis = pBeginsParenthesis
        endsParenthesis = pEndsWithParentesis
    End Sub

    ''' <summary>
    ''' An Object argument lands here, including a Long or Double, which widen to Object rather than
    ''' narrowing to Integer. The value is stored only as serialized text, and conditionDate keeps
    ''' its default value.
    ''' </summary>
    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Object)
        operatorToUse = _operator
        conditionSerielizedObject = serializer.objectToString(_condition)
        name = _name
        ANDorOR = AndOrOrenum.ANDvalue
    End Sub

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Object, pAndOrOr As AndOrOrenum, Optional ByVal pBeginsParenthesis As Boolean = False, Optional pEndsWithParentesis As Boolean = False)
        operatorToUse = _operator
        conditionSerielizedObject = serializer.objectToString(_condition)
        name = _name
        ANDorOR = pAndOrOr
        beginsParenthesis = pBeginsParenthesis
        endsParenthesis = pEndsWithParentesis
    End Sub

    ''' <summary>
    ''' The encrypted argument is not read; it only separates this overload from the plain Object
    ''' one. Either value stores the encrypted form in conditionEncryptedObject, while
    ''' conditionSerielizedObject stays Nothing.
    ''' </summary>
    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Object, ByVal encrypted As Boolean)

        operatorToUse = _operator
        conditionEncryptedObject = Encrypt.EncryptText(serializer.objectToString(_condition))
        name = _name
        ANDorOR = AndOrOrenum.ANDvalue
    End Sub

    Public Sub New(ByVal _name As String, ByVal _operator As operatorEnum, ByVal _condition As Object, ByVal encrypted As Boolean, pAndOrOr As AndOrOrenum, Optional ByVal pBeginsParenthesis As Boolean = False, Optional pEndsWithParentesis As Boolean = False)

        operatorToUse = _operator
        conditionEncryptedObject = Encrypt.EncryptText(serializer.objectToString(_condition))
        name = _name
        ANDorOR = pAndOrOr
        beginsParenthesis = pBeginsParenthesis
        endsParenthesis = pEndsWithParentesis
    End Sub


    ''' <summary>
    ''' Concatenates the fields without separators. For example, name age, equals and Integer 30
    ''' give ageequals30, then the date text, then ANDvalueFalseFalse. conditionLong, conditionFloat
    ''' and the object fields are left out, so conditions differing only there produce the same
    ''' text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return name + operatorToUse.ToString() + conditionString + conditionInt.ToString() + conditionDate.ToString + ANDorOR.ToString() & beginsParenthesis.ToString() & endsParenthesis.ToString()
    End Function

End Class
