' Splits a dot-separated key into trimmed segments per level, kept in module-level arrays.
Partial Module Per_excel_mastri
    Dim arrayString() As String
    Dim s() As Double
    Dim arrayGruppo() As String
    Dim arrayInizioGruppo() As String
    Dim arrayTotaleGruppo() As String
    Dim NumeroLivelli As Integer
    Dim DataComodo As Date
    Dim F As Integer
    Private Sub Scomponi_Chiave(ByRef idchiave As String)
        F = 0
        ' Needs every array sized to at least NumeroLivelli.
        For i = 0 To NumeroLivelli
            s(i) = 0
        Next
        For i = 0 To NumeroLivelli
            arrayString(i) = ""
        Next
        For i = 0 To NumeroLivelli
            arrayInizioGruppo(i) = ""
        Next
        For i = 0 To NumeroLivelli
            arrayTotaleGruppo(i) = ""
        Next
        For i = 0 To NumeroLivelli
            arrayGruppo(i) = ""
        Next
        ' Each dot before the last character raises F and stores the next segment's start in s(F).
        For i = 1 To Len(idchiave) - 1
            If Mid(idchiave, i, 1) = "." Then
                F = F + 1
                s(F) = i + 1
            End If
        Next
        ReDim arrayString(NumeroLivelli)
        ReDim arrayGruppo(NumeroLivelli)
        ReDim Preserve s(NumeroLivelli)
        ' With s(0)=0, key "01.02.03" gives s(1)=4, s(2)=7 and F=2, so the segments are "01", "02"
        ' and "03".
        arrayString(0) = Trim(Mid(idchiave, 1, s(1) - s(0) - 2))
        For i = 1 To F
            If i < F Then
                arrayString(i) = Trim(Mid(idchiave, s(i), s(i + 1) - s(i) - 1))
            Else
                ' The final segment takes the rest of the key.
                arrayString(i) = Trim(Mid(idchiave, s(i)))
            End If
        Next
    End Sub
End Module
