' Stand-in for DevExpress's criteria language, written for this project from its callers: it
' reads "Property = value", "Count()" and constants (numbers, True/False, 'text').
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace DevExpress.Data.Filtering

    Public MustInherit Class CriteriaOperator

        ''' <summary>
        ''' Only Count(), a single Property = value comparison and a lone constant are read.
        ''' Anything else, such as And or Or, gives FormatException, where the real parser reads the
        ''' whole language and throws CriteriaParserException.
        ''' </summary>
        Public Shared Function Parse(ByVal criteria As String) As CriteriaOperator
            Dim text As String = criteria.Trim()
            If Regex.IsMatch(text, "^Count\(\s*\)$", RegexOptions.IgnoreCase) Then Return New CountOperator()
            Dim binary As Match = Regex.Match(text, "^\[?([A-Za-z_]\w*)\]?\s*=\s*(.+)$")
            If binary.Success Then Return New BinaryOperator(binary.Groups(1).Value, Literal(binary.Groups(2).Value))
            Return New ConstantValue(Literal(text))
        End Function

        Private Shared Function Literal(ByVal text As String) As Object
            text = text.Trim()
            Dim number As Decimal
            If text.Length >= 2 AndAlso text.StartsWith("'") AndAlso text.EndsWith("'") Then Return text.Substring(1, text.Length - 2).Replace("''", "'")
            If String.Equals(text, "True", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(text, "False", StringComparison.OrdinalIgnoreCase) Then Return False
            If Decimal.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return number
            Throw New FormatException("Criteria not understood: " & text)
        End Function

        Friend MustOverride Function Evaluate(ByVal item As Object) As Object

        ''' <summary>
        ''' An object fits when the criteria's value, as Convert.ToBoolean reads it, is True.
        ''' </summary>
        Friend Function Fit(ByVal item As Object) As Boolean
            Try
                Return Convert.ToBoolean(Evaluate(item), CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                Return False
            End Try
        End Function

    End Class

    Friend NotInheritable Class ConstantValue
        Inherits CriteriaOperator

        Private ReadOnly _value As Object

        Friend Sub New(ByVal value As Object)
            _value = value
        End Sub

        Friend Overrides Function Evaluate(ByVal item As Object) As Object
            Return _value
        End Function
    End Class

    Friend NotInheritable Class CountOperator
        Inherits CriteriaOperator

        Friend Overrides Function Evaluate(ByVal item As Object) As Object
            Return If(item Is Nothing, 0, 1)
        End Function
    End Class

    ''' <summary>
    ''' Property = value, the value converted to the property's type; a property the object lacks
    ''' never fits.
    ''' </summary>
    Friend NotInheritable Class BinaryOperator
        Inherits CriteriaOperator

        Private ReadOnly _propertyName As String
        Private ReadOnly _value As Object

        Friend Sub New(ByVal propertyName As String, ByVal value As Object)
            _propertyName = propertyName
            _value = value
        End Sub

        Friend Overrides Function Evaluate(ByVal item As Object) As Object
            Dim prop = If(item Is Nothing, Nothing, item.GetType().GetProperty(_propertyName))
            If prop Is Nothing Then Return False
            Dim actual As Object = prop.GetValue(item)
            If actual Is Nothing Then Return _value Is Nothing
            Return actual.Equals(Convert.ChangeType(_value, actual.GetType(), CultureInfo.InvariantCulture))
        End Function
    End Class

End Namespace
