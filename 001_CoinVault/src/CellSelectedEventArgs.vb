''' <summary>
''' Carries a row and column for grid cell events; the fields are Friend so DataGridEx can rewrite
''' one instance in place for each mouse-over notification.
''' </summary>
Public Class CellSelectedEventArgs
    Inherits EventArgs

    Friend rp As Integer
    Friend cp As Integer

    Public Sub New(ByVal r As Integer, ByVal c As Integer)
        rp = r : cp = c
    End Sub
    Public ReadOnly Property Row() As Integer
        Get
            Return rp
        End Get
    End Property
    Public ReadOnly Property Column() As Integer
        Get
            Return cp
        End Get
    End Property
End Class
