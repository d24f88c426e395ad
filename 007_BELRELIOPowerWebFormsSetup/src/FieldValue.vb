''' <summary>
''' Pairs a field name with an untyped value, both set by the constructor and left publicly
''' writable.
''' </summary>
Public Class FieldValue


    Public FieldName As String
    Public Data As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        Me.FieldName = name
        Me.Data = value
    End Sub


End Class
