Option Strict Off
Option Explicit On
Module funzioni
    Dim verofalso As Boolean
    ''' <summary>
    ''' The name match ignores case, so "prirenologon" finds the PrirenoLogon form. The result is
    ''' False when no open form matches.
    ''' </summary>
    Public Function IsLoaded(ByRef F_Form As String) As Boolean
        Dim i As Object
        For i = 0 To My.Application.OpenForms.Count - 1
            If LCase(My.Application.OpenForms(i).Name) = LCase(F_Form) Then
                Return True
            End If
        Next
        Return False
    End Function
End Module
