' Stores one object, supplied at construction, in a private field.
Imports Microsoft.Win32

Class CloseFormCallback
    Private _p1 As Object

#Region "Constructors"

    Public Sub New(p1 As Object)
        Me._p1 = p1
    End Sub

#End Region

End Class
