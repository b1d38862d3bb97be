''' <summary>
''' Each function looks up one row of the shared ADODB connection cn by an id or a code and returns
''' one field or a flag from it. Most functions exit at once with a default when IsNt accepts the
''' argument, and every function keeps that default when the query finds no row. F_CodMacroArea runs
''' two queries in sequence: it reads the child area's code, then looks up the parent area from it.
''' The functions share no state except the module field Stri and the external TblInput.
''' </summary>
Module ModuliDortevan
    ''' <summary>
    ''' Set only by F_AreaSettore; as a module-level field its last value stays after each call
    ''' returns.
    ''' </summary>
    Dim Stri As String

    Public Function F_MacroArea(ByRef C_settore As Double) As String
        ' The empty string is returned both when IsNt accepts the id and when no Areeprogetti row
        ' matches it.
        F_MacroArea = ""
        If IsNt(C_settore) Then Exit Function
        Dim Cu As New ADODB.Recordset
        With Cu
            ' Cursor type 3 and lock type 2 are ADODB's static cursor and pessimistic lock; the
            ' numeric id is concatenated straight into the SQL text.
            .Open("select * from Areeprogetti where idautonumber = " & C_settore, cn, 3, 2)
            If Not .EOF Then F_MacroArea = .Fields("Codice").Value
            .Close()
        End With
    End Function
    Public Function F_DesMacroArea(ByRef C_settore As Double) As String
        F_DesMacroArea = ""
        If IsNt(C_settore) Then Exit Function
        Dim Cu As New ADODB.Recordset
        With Cu
            .Open("select * from Areeprogetti where idautonumber = " & C_settore, cn, 3, 2)
            ' Code and description are joined with one space, so code "0102" and description
            ' "Nord" give "0102 Nord".
            If Not .EOF Then F_DesMacroArea = .Fields("Codice").Value & " " & .Fields("descrizione").Value
            .Close()
        End With
    End Function
    Public Function F_CodMacroArea(ByRef C_settore As Double) As Double
        ' Assigning Nothing to a Double gives 0, so callers get 0 for a null id or a missing row.
        F_CodMacroArea = Nothing
        If IsNt(C_settore) Then Exit Function
        Dim Cu As New ADODB.Recordset
        Dim RsApo As New ADODB.Recordset
        With Cu
            .Open("select * from Areeprogetti where idautonumber = " & C_settore, cn, 3, 2)
            If Not .EOF Then
                ' The parent is found by the first two characters of the child's code: a child
                ' with Codice "0305" looks up the row whose Codice is "03" and returns that row's
                ' IdAutonumber.
                RsApo.Open("select * from areeprogetti where codice = '" & Left(.Fields("Codice").Value, 2) & "'", cn, 3, 2)
                If Not RsApo.EOF Then
                    F_CodMacroArea = RsApo.Fields("IdAutonumber").Value
                End If
                RsApo.Close()
            End If
            .Close()
        End With
    End Function

    Public Function F_ImpegnoClienti(ByRef C_Riga As Double) As Double
        ' Returns the IdImpegno of the client commitment row, or 0 when the row is missing.
        F_ImpegnoClienti = Nothing
        If IsNt(C_Riga) Then Exit Function
        Dim Cu As New ADODB.Recordset
        With Cu
            .Open("select * from ClientiImpegniProgetti where idautonumber = " & C_Riga, cn, 3, 2)
            If Not .EOF Then
                F_ImpegnoClienti = .Fields("IdImpegno").Value
            End If
            .Close()
        End With
    End Function

    Public Function F_ImpegnoFornitori(ByRef C_Riga As Double) As Double
        F_ImpegnoFornitori = Nothing
        If IsNt(C_Riga) Then Exit Function
        Dim Cu As New ADODB.Recordset
        With Cu
            .Open("select * from FornitoriImpegniProgetti where idautonumber = " & C_Riga, cn, 3, 2)
            If Not .EOF Then
                F_ImpegnoFornitori = .Fields("IdImpegno").Value
            End If
            .Close()
        End With
    End Function

    Public Function F_ImpegnoDesClienti(ByRef C_Riga As Double) As String
        ' With a String result, 0 is converted to the text "0", not the empty string, and "0" is
        ' what a miss returns.
        F_ImpegnoDesClienti = 0
        If IsNt(C_Riga) Then Exit Function
        Dim Cu As New ADODB.Recordset
        With Cu
            .Open("select * from ClientiImpegniProgetti where idautonumber = " & C_Riga, cn, 3, 2)
            If Not .EOF Then
                F_ImpegnoDesClienti = .Fields("descrizione").Value
            End If
            .Close()
        End With
    End Function

    Public Function F_ImpegnoDesFornitori(ByRef C_Riga As Double) As String
        F_ImpegnoDesFornitori = 0
        If IsNt(C_Riga) Then Exit Function
        Dim Cu As New ADODB.Recordset
        With Cu
            .Open("select * from FornitoriImpegniProgetti where idautonumber = " & C_Riga, cn, 3, 2)
            If Not .EOF Then
                F_ImpegnoDesFornitori = .Fields("descrizione").Value
            End If
            .Close()
        End With
    End Function

    Public Function F_AreaSettore(ByRef C_finanziatore As Double) As String
        ' "FileExcel" is the fallback for a null argument or an unmatched code.
        F_AreaSettore = "FileExcel"
        If IsNt(C_finanziatore) Then Exit Function
        Dim RsCr As New ADODB.Recordset
        With RsCr
            ' The number is turned into text by FormatIntZero with 7 and "0", and that text is
            ' matched against Codice, not against the numeric id that F_AreaProgetti uses.
            Stri = FormatIntZero(C_finanziatore, 7, "0")
            .Open("select * from AreeProgetti where Codice = '" & Stri & "'", cn, 3, 2)
            If Not .EOF Then F_AreaSettore = .Fields("descrizione").Value
            .Close()
        End With
    End Function

    Public Function F_Patrimoniale(ByRef C_Conto As Double) As Boolean
        F_Patrimoniale = False
        If IsNt(C_Conto) Then Exit Function
        Dim Rs As New ADODB.Recordset
        With Rs
            .Open("select * from conti where idconto = " & C_Conto, cn, 3, 2)
            If Not .EOF Then
                ' Only mastro 2 or 3 yields True; any other mastro, or no row, leaves False.
                If .Fields("Idmastro").Value = 2 Or .Fields("Idmastro").Value = 3 Then
                    F_Patrimoniale = True
                End If
            End If
            .Close()
        End With
    End Function

    Public Function F_Proventi(ByRef C_Conto As Double) As Boolean
        Dim Rs As New ADODB.Recordset
        F_Proventi = False
        ' Unlike the functions above, there is no IsNt guard, and the query text goes through the
        ' shared TblInput variable.
        TblInput = "Select * from conti where idconto = " & C_Conto
        ' Any error from Open, EOF or Close is skipped, and the result then stays False unless a
        ' field read succeeds.
        On Error Resume Next
        Rs.Open(TblInput, cn, 3, 2)
        If Not Rs.EOF Then
            ' Only mastro 1 counts as income; F_Oneri checks mastro 4 the same way.
            Select Case Rs.Fields("Idmastro").Value
                Case 1
                    F_Proventi = True
            End Select
            Rs.Close()
        Else
            Rs.Close()
        End If
    End Function


    Public Function F_Oneri(ByRef idconto As Double) As Boolean
        Dim Rs As New ADODB.Recordset
        F_Oneri = False
        TblInput = "Select * from conti where idconto = " & idconto
        On Error Resume Next
        Rs.Open(TblInput, cn, 3, 2)
        If Not Rs.EOF Then
            Select Case Rs.Fields("Idmastro").Value
                Case 4
                    F_Oneri = True
            End Select
            Rs.Close()
        Else
            Rs.Close()
        End If
    End Function


    Public Function F_AreaProgetti(ByRef C_finanziatore As Double) As String
        F_AreaProgetti = "FileExcel"
        If IsNt(C_finanziatore) Then Exit Function
        Dim RsCr As New ADODB.Recordset
        With RsCr
            ' Same fallback as F_AreaSettore, but it searches by idautonumber and returns Codice.
            .Open("select * from AreeProgetti where idautonumber = " & C_finanziatore, cn, 3, 2)
            If Not .EOF Then F_AreaProgetti = .Fields("Codice").Value
            .Close()
        End With
    End Function

End Module
