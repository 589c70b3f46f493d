' Stand-in for Windows PowerShell's PSObject: one package that an Appx cmdlet of the stand-in in
' PowerShell.vb returns, with its properties by name.
Public Class PSObject
    Public ReadOnly Property Properties As New Dictionary(Of String, PSPropertyInfo)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Takes property names and values in turn.
    ''' </summary>
    Friend Sub New(ParamArray namesAndValues As Object())
        For i As Integer = 0 To namesAndValues.Length - 1 Step 2
            Properties(namesAndValues(i)) = New PSPropertyInfo With {.Value = namesAndValues(i + 1)}
        Next
    End Sub
End Class

Public Class PSPropertyInfo
    Public Property Value As Object
End Class
