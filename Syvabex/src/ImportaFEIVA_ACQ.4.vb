' Loads an invoice XML file with FatturaElettronica tags into a per-machine table, rebuilds it one
' tag per row, and scans the rows to fill the invoice line arrays. ImportazioneXML copies the
' file's lines into FatturaEl_ plus NomePc and calls LeggiFE. RiletturaXML splits the same rows at
' tag boundaries into RIFatturaEl_, renames that table over the original, strips characters
' outside an allowed set, and calls LeggiFE again before the form's follow-up steps. The methods
' share the connection cn, the recordsets rrcd0 and rrcd1, and the form-level Stringa, NomeTabella
' and sql.
Imports System.IO
Imports ADODB

Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends each tab-free, trimmed line of the file Nometxt to FatturaEl_ plus NomePc when IsNt
    ''' reports False, then hands the table to LeggiFE.
    ''' </summary>
    Public Sub ImportazioneXML(ByRef Nometxt As String)
        Dim linea As String
        NomeTabella = "FatturaEl_" & NomePc
        Dim Rst As Recordset
        ' Rst and rrcd1 refer to the same recordset object, so closing rrcd1 below closes the
        ' table opened here.
        Rst = rrcd1
        Rst.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only the file open and the first read use errori1. It shows the message, releases the
        ' file and the table, and leaves.
        On Error GoTo errori1
        objStreamReader = New StreamReader(Nometxt)
        linea = objStreamReader.ReadLine()
        ' From here any error jumps to errori. The lines not yet read are skipped, and the error
        ' goes on to the caller, which shows it and does not parse the stored rows.
        On Error GoTo errori
        ' The first line is handled apart from the loop only because it falls under errori1; it is
        ' stored the same way as the others.
        Stringa = linea 'Sostituisce caratteri strani
        Stringa = Replace(Stringa, vbTab, "")
        Stringa = Trim(Stringa)
        If IsNt(Stringa) = False Then
            Rst.AddNew()
            Rst.Fields("Testo").Value = Trim(Stringa)
            Rst.Update()
        End If
        Do While objStreamReader.EndOfStream = False
            linea = objStreamReader.ReadLine()
            Stringa = linea 'Sostituisce caratteri strani
            Stringa = Replace(Stringa, vbTab, "")
            Stringa = Trim(Stringa)
            If IsNt(Stringa) = False Then
                Rst.AddNew()
                Rst.Fields("Testo").Value = Trim(Stringa)
                Rst.Update()
            End If
        Loop
' The normal path also falls through here, so the cleanup always runs and LeggiFE runs when no
' error occurred.
errori:
        objStreamReader.Close()
        Rst = Nothing
        rrcd1.Close()
        If Err.Number <> 0 Then Err.Raise(Err.Number, , Err.Description)
        LeggiFE()
        Exit Sub
errori1:    MsgBox(Err.Description)
        If objStreamReader IsNot Nothing Then objStreamReader.Close()
        Rst = Nothing
        rrcd1.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rewrites the stored rows so each row holds one tag, from the invoice header to the closing
    ''' body tag, then replaces the table and refills the form.
    ''' </summary>
    Public Sub RiletturaXML()
        Dim Rst1 As Recordset
        NomeTabella = "FatturaEl_" & NomePc
        Rst1 = rrcd0
        Rst1.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Stringa = Rst1.Fields("testo").Value
        ' A first row that starts with the FileMetadati element leaves the table untouched, with
        ' no split and no call to LeggiFE.
        If Stringa Like "<ns3:FileMetadati xmlns:ns2=*" Then
            Rst1.Close()
            Exit Sub
        End If
        Dim lenStr, str_Len As Integer
        Dim Stringa1 As String
        ' The rebuilt rows go to RIFatturaEl_ plus NomePc through rrcd1, while Rst1 reads through
        ' rrcd0.
        rrcd1.Open("RIFatturaEl_" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' errori1 shows each error and resumes at the following statement, so a failing step is
        ' skipped rather than ending the method.
        On Error GoTo errori1
        Stringa = Rst1.Fields("testo").Value
        Do While Rst1.EOF = False
            If Rst1.EOF Then GoTo L1006
            Stringa = Rst1.Fields("Testo").Value
            lenStr = Len(Stringa)
' Rows are skipped until one contains the header start tag; if the table ends first, the jump to
' L1006 still swaps the tables.
L7:         Stringa = Rst1.Fields("Testo").Value
            lenStr = Len(Stringa)
            str_Len = InStr(1, Stringa, "<FatturaElettronicaHeader>")
            If str_Len = 0 Then
                Rst1.MoveNext()
                If Rst1.EOF Then GoTo L1006
                GoTo L7
            End If
            ' Cuts away the text before the header tag: with the tag at position 4 of a
            ' 30-character row, Right keeps 27 characters, starting at the tag.
            Stringa = Microsoft.VisualBasic.Right(Stringa, lenStr - str_Len + 1)
            Dim str1 As String
            lenStr = Len(Stringa)
            str_Len = InStr(1, Stringa, ">") 'Estrae Primo TAG
            str1 = Microsoft.VisualBasic.Left(Stringa, str_Len)
            rrcd1.AddNew()
            rrcd1.Fields("Testo").Value = Trim(str1)
            rrcd1.Update()
            ' Each pass cuts the text just after the next "><" pair. For "<a><b>x</b></a>", one
            ' pass gives "<a>" and leaves "<b>x</b></a>", and the next gives "<b>x</b>" and leaves
            ' "</a>". The loop ends when InStr finds no further pair.
            Do While str_Len <> 0
                lenStr = Len(Stringa)
                str_Len = InStr(1, Stringa, "><")
                str1 = Microsoft.VisualBasic.Left(Stringa, str_Len) 'Estrae gli altri TAG aperti e chiusi
                Stringa = Microsoft.VisualBasic.Right(Stringa, lenStr - str_Len)
                lenStr = Len(Stringa)
                rrcd1.AddNew()
                rrcd1.Fields("Testo").Value = Trim(str1)
                rrcd1.Update()
                ' Like without wildcards means the piece must equal the closing body tag exactly,
                ' and that ends the whole rebuild.
                If str1 Like "</FatturaElettronicaBody>" Then GoTo L1006
            Loop
            If Rst1.EOF Then GoTo L1006
            Rst1.MoveNext()
            ' After the split row, later rows are copied whole and trimmed until one contains the
            ' closing body tag.
            Do While Rst1.EOF = False
                Stringa = Trim(Rst1.Fields("Testo").Value)
                rrcd1.AddNew()
                rrcd1.Fields("Testo").Value = Stringa
                rrcd1.Update()
                If Stringa Like "*</FatturaElettronicaBody>*" Then GoTo L1006
                Rst1.MoveNext()
            Loop
        Loop
        Rst1.Close()
        rrcd1.Close()
        Rst1 = Nothing
' The jumps here skip the closes of Rst1 and rrcd1 above, so Close_rrcd is the only step between
' them and the table drop.
L1006:
        Close_rrcd()
        ' Doubling ] inside the bracketed name and ' inside the N'' literals keeps NomePc from
        ' ending the identifier or string early. The rename gives the split rows the original
        ' table name.
        sql = "DROP TABLE [FatturaEl_" & Replace(NomePc, "]", "]]") & "]"
        cn.Execute(sql)
        sql = "EXECUTE sp_rename N'RIFatturaEl_" & Replace(NomePc, "'", "''") & "', N'FatturaEl_" & Replace(NomePc, "'", "''") & "', 'OBJECT'"
        cn.Execute(sql)
        Dim rs As Recordset
        rs = rrcd1

        rs.Open("FatturaEl_" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Each character of a row is kept only if its LCase form is in this set, so capitals pass:
        ' "É" becomes "é" and is kept, while "Ä" becomes "ä" and is dropped.
        Stringa = "1234567890ìabcdefghijklmnopqrstuvwxyz<>,  .;:-_ùàòç°§+*[]èé^?=)(/&%$£!|\@"""
        Do While rs.EOF = False
            Dim NuovaStr As String
            Dim StrApp As String
            Dim app As Integer
            Stringa1 = rs.Fields("testo").Value
            StrApp = ""
            lenStr = Len(Stringa1)
            i = 1
            Do While i <= lenStr
                NuovaStr = Mid(Stringa1, i, 1)
                app = InStr(1, Stringa, LCase(NuovaStr))
                If app <> 0 Then
                    StrApp = StrApp & NuovaStr
                End If
                i = i + 1
            Loop
            rs.Fields("testo").Value = StrApp
            rs.Update()
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        ' LeggiFE reads the filtered table and fills the line arrays and flags before the saving
        ' and layout calls that follow.
        LeggiFE()
        SalvaRighe()
        RidimensionaIntestazione()
        RidimensionaDettaglio()
        RidimensionaPiede()
        RidimensionaXML()
        DCProgetti.Focus()
        FineImport()
        Exit Sub
errori1:    MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Walks the FatturaEl_ rows in order, tracking the current section through the FE_ flags. It
    ''' sizes the C_ line arrays by NumeroLinea and counts DatiRiepilogo blocks in FI.
    ''' </summary>
    Private Sub LeggiFE()
        ' The first six arrays restart with a single element at index 0, so they carry nothing
        ' over from an earlier import.
        F = 0
        ReDim C_NumeroLinea(F)
        ReDim C_Descrizione(F)
        ReDim C_Quantita(F)
        ReDim C_PrezzoUnitario(F)
        ReDim C_PrezzoTotale(F)
        ReDim C_AliquotaIVA(F)
        FE_Header = False
        FE_IdInvia = False
        FE_For1 = False
        FE_Cliente = False
        FE_DatiGen = False
        FE_Corpo = False
        FE_Piede = False
        FE_Piede = False
        FE_RitFisc = False
        FE_Cassa = False
        FI = 0
        F = 0
        Dim Rst0 As Recordset
        Dim Stringa1 As String

        Rst0 = rrcd0
        sql = "SELECT * from [FatturaEl_" & Replace(NomePc, "]", "]]") & "]"
        Rst0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Rst0.EOF = False
            Stringa1 = Rst0.Fields("Testo").Value
            Stringa1 = Trim(Stringa1)
            Stringa1 = Replace(Stringa1, vbTab, "")
            C_Riga = Rst0.Fields("ID").Value
            If Stringa1 Like "*<DatiRitenuta>*" Then FE_RitFisc = True
            If Stringa1 Like "*</DatiRitenuta>*" Then FE_RitFisc = False
            If Stringa1 Like "*<DatiCassaPrevidenziale>*" Then FE_Cassa = True
            If Stringa1 Like "*</DatiCassaPrevidenziale>*" Then FE_Cassa = False
            ' Closing tags are tested before opening tags here, so a row holding both leaves the
            ' flag set. For DatiRitenuta and DatiCassaPrevidenziale above, the order is reversed,
            ' so such a row clears the flag.
            If Stringa1 Like "*</FatturaElettronicaHeader>*" Then FE_Header = False
            If Stringa1 Like "*</IdTrasmittente>*" Then FE_IdInvia = False
            If Stringa1 Like "*</CedentePrestatore>*" Then FE_For1 = False
            If Stringa1 Like "*</CessionarioCommittente>*" Then FE_Cliente = False
            If Stringa1 Like "*</DatiGenerali>*" Then FE_DatiGen = False
            If Stringa1 Like "*</DettaglioLinee>*" Then FE_Corpo = False
            If Stringa1 Like "*</DatiRiepilogo>*" Then FE_Piede = False
            If Stringa1 Like "*<FatturaElettronicaHeader>*" Then FE_Header = True
            If Stringa1 Like "*<IdTrasmittente>*" Then FE_IdInvia = True
            If Stringa1 Like "*<CedentePrestatore>*" Then FE_For1 = True
            If Stringa1 Like "*<CessionarioCommittente>*" Then FE_Cliente = True
            If Stringa1 Like "*<DatiGenerali>*" Then FE_DatiGen = True
            ' The DatiBeniServizi test has no wildcards, so only a row equal to that tag starts
            ' the body.
            If Stringa1 Like "*<DettaglioLinee>*" Or Stringa1 Like "<DatiBeniServizi>" Then FE_Corpo = True
            If FE_Corpo Then
                If Stringa1 Like "*<NumeroLinea>*</NumeroLinea>*" Then
                    If Stringa1 Like "*<NumeroLinea>*</NumeroLinea>*" Then
                        Dim a, b, n As Integer

                        ' Traced for "<NumeroLinea>3</NumeroLinea>": a is 1 and then 13 at the
                        ' tag's ">", b is 15, and Mid(Stringa1, 14, 1) gives "3".
                        a = InStr(1, Stringa1, "<NumeroLinea>")
                        a = InStr(a, Stringa1, ">")
                        b = InStr(a, Stringa1, "</")
                        n = Mid(Stringa1, a + 1, b - a - 1)
                        ' Numbers outside 0 to the table's row count are ignored. A valid one
                        ' resizes the line arrays to that index, keeping earlier entries, and
                        ' clears that line's summary fields.
                        If n >= 0 And n <= Rst0.RecordCount Then
                            F = n

                            ReDim Preserve C_NumeroLinea(F)
                            ReDim Preserve C_Descrizione(F)
                            ReDim Preserve C_Quantita(F)
                            ReDim Preserve C_PrezzoUnitario(F)
                            ReDim Preserve C_PrezzoTotale(F)
                            ReDim Preserve C_AliquotaIVA(F)
                            ReDim Preserve C_AliquotaIVAP(F)
                            ReDim Preserve C_ImponibileImporto(F)
                            ReDim Preserve C_Imposta(F)
                            ReDim Preserve C_EsigibilitaIVA(F)
                            ReDim Preserve C_RiferimentoNormativo(F)

                            C_NumeroLinea(F) = F
                            C_AliquotaIVAP(F) = 0
                            C_ImponibileImporto(F) = 0
                            C_Imposta(F) = 0
                            C_EsigibilitaIVA(F) = ""
                            C_RiferimentoNormativo(F) = ""
                            C_ImpRF(F) = ""
                        End If
                    End If
                End If
            End If
            If FE_Piede And Stringa1 Like "*<DatiRiepilogo>*" Then FE_Piede = True
            If Stringa1 Like "*<DatiRiepilogo>*" Then
                FE_Piede = True
                ' FI counts DatiRiepilogo blocks, and FE_Piede stays set until the matching
                ' closing tag.
                FI = FI + 1
            End If
            ' Entering the customer section clears the supplier flag even if its closing tag was
            ' not seen.
            If FE_Cliente Then
                FE_For1 = False
            End If
            ' Once reached on the first row, Resume Next stays in force for the rest of the loop,
            ' so errors on later rows, including the conversion of n, are skipped. An error
            ' earlier on the first row goes to the caller.
            On Error Resume Next
            Stringa = SotituisciDes(Stringa1, C_Riga)
            ' The row is written back with the trimmed, tab-free text, while the result of
            ' SotituisciDes goes only to Stringa.
            Rst0.Fields("Testo").Value = Stringa1
            Stringa1 = ""
            C_Riga = 0

            Rst0.Update()
            Rst0.MoveNext()
        Loop
        Rst0.Close()
        Rst0 = Nothing
    End Sub

End Class
