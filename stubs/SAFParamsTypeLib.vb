' Stand-in for the Mellaria.SAF.SAFParamsTypeLib type library: the named-value Params that the SAF
' server and its callers pass around.
Namespace Global.Mellaria.SAF.SAFParamsTypeLib

    Public Interface ISAFParams
        Function Exists(Name As String) As Boolean
        Property Value(Name As String) As Object
    End Interface

    ''' <summary>
    ''' Keeps named values; names ignore case.
    ''' </summary>
    Public Class SAFParams
        Implements ISAFParams

        Private mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function Exists(Name As String) As Boolean Implements ISAFParams.Exists
            Return mValues.ContainsKey(Name)
        End Function

        ''' <summary>
        ''' A missing name reads as Nothing.
        ''' </summary>
        Public Property Value(Name As String) As Object Implements ISAFParams.Value
            Get
                Dim v As Object = Nothing
                mValues.TryGetValue(Name, v)
                Return v
            End Get
            Set(v As Object)
                mValues(Name) = v
            End Set
        End Property
    End Class

End Namespace
