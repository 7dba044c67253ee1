' Stand-in for Mellaria.SAF.ServFunctions: the SAF server's helper functions, of which the agent uses
' ParamsValue.
Imports Mellaria.SAF.SAFParamsTypeLib

Namespace Global.Mellaria.SAF.ServFunctions

    Public Module SAFServFunctions
        ''' <summary>
        ''' The value stored in Params under Name or, with a SubName, the value under SubName in the
        ''' Params stored under Name ("cmdYes", "Caption"). Writing sets the value under Name.
        ''' </summary>
        Public Property ParamsValue(Params As ISAFParams, Name As String, Optional SubName As String = "") As Object
            Get
                If SubName = "" Then Return Params.Value(Name)
                Dim Inner As ISAFParams = TryCast(Params.Value(Name), ISAFParams)
                If Inner Is Nothing Then Return Nothing
                Return Inner.Value(SubName)
            End Get
            Set(v As Object)
                Params.Value(Name) = v
            End Set
        End Property
    End Module

End Namespace
