' Carries a grid cell position as event data: two plain settable integers, Row and Column, with no
' range checks, which the palette control fills with one-based values.
Namespace GridSelection
Friend Class CellSelectedEventArgs
    Inherits EventArgs
#Region "-     Variables     -"
    Private mRow As Integer
    Private mColumn As Integer
#End Region

#Region "-     Properties     -"
    Public Property Row() As Integer
        Get
            Return mRow
        End Get
        Set(ByVal value As Integer)
            mRow = value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return mColumn
        End Get
        Set(ByVal value As Integer)
            mColumn = value
        End Set
    End Property
#End Region

End Class
End Namespace
