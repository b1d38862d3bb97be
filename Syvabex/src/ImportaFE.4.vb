' Stages an electronic invoice XML file in database tables whose names end in NomePc, so each
' workstation works on its own copies. ImportazioneXML copies the file line by line into
' FatturaEl_ rows and then runs LeggiFE. RiletturaXML re-splits those rows so each row holds one
' element, swaps the rebuilt table in under the same name, strips unexpected characters and runs
' LeggiFE again before the Salva and Ridimensiona steps. LeggiFE walks the rows in Id order,
' tracks which invoice section is open through the FE_ flags and sizes the C_ arrays by
' NumeroLinea. The methods share state through fields such as sql, Stringa, rrcd0 and rrcd1, and
' InitFE separately recreates the FE_Temp working table.
Imports System.Data.OleDb


Partial Public Class ImportaFE
       Inherits System.Windows.Forms.Form
    'NumeroLinea has at most four digits in the electronic invoice format
    Private Const MaxNumeroLinea As Integer = 9999


    Private Sub InitFE()
        ' Errors from dropping a table that does not exist yet are ignored, so a first run on a
        ' workstation still reaches the CREATE below.
        On Error Resume Next
        sql = "DROP table FE_Temp" & NomePc
        cn.Execute(sql)


        On Error GoTo L0
        ' Deducibile is NOT NULL with default 1, so inserts that omit it store 1.
        sql = "CREATE table FE_Temp" & NomePc
        sql = sql & vbCrLf & " (Id Int NULL"
        sql = sql & vbCrLf & " , IdPaese nvarchar(2) NULL"
        sql = sql & vbCrLf & " , IdCodice NVarchar(20) NULL"
        sql = sql & vbCrLf & " , FormatoTrasmissione nvarchar(10) NULL"
        sql = sql & vbCrLf & " , CodiceDestinatario nvarchar(50) NULL"
        sql = sql & vbCrLf & " , PartitaIva nvarchar(13) NULL"
        sql = sql & vbCrLf & " , CodiceFiscale nvarchar(16) NULL"
        sql = sql & vbCrLf & " , NomeSocietà nvarchar(50) NULL"
        sql = sql & vbCrLf & " , Indirizzo nvarchar(255) NULL"
        sql = sql & vbCrLf & " , CAP nvarchar(20) NULL"
        sql = sql & vbCrLf & " , Città nvarchar(50) NULL"
        sql = sql & vbCrLf & " , StatoOProvincia nvarchar(20) NULL"
        sql = sql & vbCrLf & " , Nazione nvarchar(2) NULL"
        sql = sql & vbCrLf & " , IdPaesePIVA nvarchar(2) NULL"
        sql = sql & vbCrLf & " , IdParIvaC nvarchar(20) NULL"
        sql = sql & vbCrLf & " , TipoDocumento nvarchar(4) NULL"
        sql = sql & vbCrLf & " , ISOVal nvarchar(4) NULL"
        sql = sql & vbCrLf & " , Data smalldatetime NULL"
        sql = sql & vbCrLf & " , Numero nvarchar(50) NULL"
        sql = sql & vbCrLf & " , ImportoTotaleDocumento Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , Causale nvarchar(250) NULL"
        sql = sql & vbCrLf & " , NumeroLinea Int NULL"
        sql = sql & vbCrLf & " , Descrizione nvarchar(MAX) NULL"
        sql = sql & vbCrLf & " , Quantita Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , PrezzoUnitario Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , PrezzoTotale Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AliquotaIVA Decimal(4,2) NULL"
        sql = sql & vbCrLf & " , QuotaIVA Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , ImpRF nvarchar(10) NULL"
        sql = sql & vbCrLf & " , RitFisc Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AlRitFisc Decimal(6,2) NULL"
        sql = sql & vbCrLf & " , CausaleRF nvarchar(10) NULL"
        sql = sql & vbCrLf & " , TipoCassa nvarchar(10) NULL"
        sql = sql & vbCrLf & " , AlCassa Decimal(6,2) NULL"
        sql = sql & vbCrLf & " , ImportoCassa Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , ImponibileCassa Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AliquotaIVACassa Decimal(6,2) NULL"
        sql = sql & vbCrLf & " , RitCassa nvarchar(10) NULL"
        sql = sql & vbCrLf & " , IdContoCassa int NULL"
        sql = sql & vbCrLf & " , IdContoRF  int NULL"
        sql = sql & vbCrLf & " , AliquotaIVAT Decimal(4,2) NULL"
        sql = sql & vbCrLf & " , ImponibileImporto Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , Imposta Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , EsigibilitaIVA nvarchar(5) NULL"
        sql = sql & vbCrLf & " , RiferimentoNormativo nvarchar(100) NULL"
        sql = sql & vbCrLf & " , CondizioniPagamento nvarchar(4) NULL"
        sql = sql & vbCrLf & " , ModalitaPagamento nvarchar(4) NULL"
        sql = sql & vbCrLf & " , DataScadenzaPagamento smalldatetime NULL"
        sql = sql & vbCrLf & " , ImportoPagamento Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IBAN nvarchar(50) NULL"
        sql = sql & vbCrLf & " , DataTransazione smalldatetime NULL"
        sql = sql & vbCrLf & " , DataReport smalldatetime NULL"
        sql = sql & vbCrLf & " , NumeroFatturaIva INT NULL"
        sql = sql & vbCrLf & " , SezIva INT NULL"
        sql = sql & vbCrLf & " , NumeroTransazione INT NULL"
        sql = sql & vbCrLf & " , IdSede INT NULL"
        sql = sql & vbCrLf & " , IdContatto INT NULL"
        sql = sql & vbCrLf & " , IdValuta INT NULL"
        sql = sql & vbCrLf & " , IdProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & " , IdProgetto INT NULL"
        sql = sql & vbCrLf & " , IdConto INT NULL"
        sql = sql & vbCrLf & " , IdGruppo INT NULL"
        sql = sql & vbCrLf & " , IdContoIva INT NULL"
        sql = sql & vbCrLf & " , IdSedeComp INT NULL"
        sql = sql & vbCrLf & " , IdSedeAmm INT NULL"
        sql = sql & vbCrLf & " , IdPagamento INT NULL"
        sql = sql & vbCrLf & " , TipoIva nvarchar(2) NULL"
        sql = sql & vbCrLf & " , IdTraiva INT NULL"
        sql = sql & vbCrLf & " , QuotaDeduzione  float"
        sql = sql & vbCrLf & " , Deducibile  Bit Not Null Default 1"
        sql = sql & vbCrLf & " , QuotaIvaDed  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdContattoBadge  int NULL"
        sql = sql & vbCrLf & " , Badge  NVarchar(20) NULL"
        sql = sql & vbCrLf & ")"

        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub
' On failure the message is shown, the statement is saved through SalvaInTxtComando and execution
' resumes after the failing line, so a failed CREATE does not stop the caller.
L0:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the file named by Nometxt into FatturaEl_, one row per line, then parses the rows
    ''' with LeggiFE. The first line is read and discarded before the loop. Cont counts lines read,
    ''' skipped ones included, so at most 3000 further lines are examined.
    ''' </summary>
    Public Sub ImportazioneXML(ByRef Nometxt As String)
        Dim Cont As Integer = 0

        NomeTabella = "FatturaEl_" & NomePc
        Dim Eseguito As String
        rrcd1.Open(NomeTabella, cn, 1, 2)

        'Apertura del file in modalità di lettura dati

        On Error GoTo L1
        ' Errors while opening the file are reported through L1 and skipped.
        objStreamReader = New System.IO.StreamReader(Nometxt)

        Eseguito = objStreamReader.ReadLine()


        'Svolgimento del programma
        While Cont <> 3000
            ' Inside the loop any error ends the import at L0. L0 still closes the reader and runs
            ' LeggiFE on the rows stored so far.
            On Error GoTo L0

            Cont = Cont + 1

            Eseguito = objStreamReader.ReadLine()

            If IsNt(Eseguito) = True Then Continue While

            'Inserimento nella variabile STRINGA dati estratti dal file

            Stringa = Eseguito

            ' Tabs are removed before trimming, so a tab followed by '<Numero>12</Numero>' is
            ' stored as '<Numero>12</Numero>'.
            Stringa = Replace(Stringa, vbTab, "")
            Stringa = Trim(Stringa)




            rrcd1.AddNew()
            rrcd1("Testo").Value = Trim(Stringa)
            rrcd1.Update()


        End While

' The loop falls through to this point after 3000 passes, and an error jumps here, so the reader
' is closed only if it was created.
L0:
        If objStreamReader IsNot Nothing Then objStreamReader.Close()

        Close_rrcd()

        LeggiFE()
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds FatturaEl_ so that each row holds one XML element, then runs the full parsing and
    ''' layout sequence. If the first row starts with the ns3:FileMetadati root, only rrcd0 is
    ''' closed and nothing else runs.
    ''' </summary>
    Public Sub RiletturaXML()
        Dim P, O As Integer
        Dim Testo, TestoR As String

        NomeTabella = "FatturaEl_" & NomePc
        rrcd0.Open(NomeTabella, cn, 1, 2)


        Stringa = rrcd0("testo").Value
        If (Stringa Like "<ns3:FileMetadati xmlns:ns2=" & "*") Then
            rrcd0.Close()
            Return
        End If

        ' Split rows go to a separate RIFatturaEl_ table, which later replaces the original.
        rrcd1.Open("RIFatturaEl_" & NomePc, cn, 1, 2)

        'Apertura del file in modalità di lettura dati

        On Error GoTo L1

        Stringa = rrcd0("testo").Value

        While Not rrcd0.EOF

            If rrcd0.EOF Then GoTo L0
            Stringa = rrcd0("Testo").Value
            P = Len(Stringa)
            ' Skips rows until one contains the opening FatturaElettronicaHeader tag; reaching EOF
            ' first goes to L0.
            Do
                Stringa = rrcd0("Testo").Value
                P = Len(Stringa)
                O = InStr(1, Stringa, "<FatturaElettronicaHeader>")
                If O = 0 Then
                    If rrcd0.EOF Then GoTo L0
                    rrcd0.MoveNext()
                Else
                    Exit Do
                End If

            Loop

            ' Drops everything before the header tag. For example, with P = 40 and O = 15 the last
            ' 26 characters are kept, starting at its '<'.
            Stringa = Strings.Right(Stringa, P - O + 1)
            P = Len(Stringa)
            O = InStr(1, Stringa, ">")
            TestoR = Strings.Left(Stringa, O)
            rrcd1.AddNew()
            rrcd1("Testo").Value = Trim(TestoR)
            rrcd1.Update()
            ' Each pass cuts the text at the next '><', so the piece ends with '>' and the
            ' remainder starts with '<'. For '<IdPaese>IT</IdPaese><IdCodice>' O is 21, and
            ' '<IdPaese>IT</IdPaese>' becomes one row. When no '><' is left, O is 0, an empty row
            ' is added and the rest of the current row is not split further.
            While O <> 0



                P = Len(Stringa)
                O = InStr(1, Stringa, "><")
                TestoR = Strings.Left(Stringa, O)
                Stringa = Strings.Right(Stringa, P - O)
                P = Len(Stringa)

                rrcd1.AddNew()
                rrcd1("Testo").Value = Trim(TestoR)
                rrcd1.Update()

                ' The closing body tag ends the copy, so nothing after it reaches the new table.
                If TestoR Like "</FatturaElettronicaBody>" Then GoTo L0
            End While

            If rrcd0.EOF Then GoTo L0
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        rrcd1.Close()
L0:
        Close_rrcd()
        ' The original table is dropped and the split table is renamed into its place with
        ' sp_rename, so later steps keep reading FatturaEl_ by the same name.
        sql = "DROP TABLE FatturaEl_" & NomePc

        cn.Execute(sql)



        sql = "EXECUTE sp_rename N'RIFatturaEl_" & NomePc & "', N'FatturaEl_" & NomePc & "', 'OBJECT'"
        cn.Execute(sql)


        rrcd1.Open("FatturaEl_" & NomePc, cn, 1, 2)

        ' This is the set of characters each row may keep. The lookup uses LCase(T) but appends T,
        ' so uppercase letters survive. Apostrophes, tabs and other characters are removed, so
        ' '<Nome>L'Arte</Nome>' becomes '<Nome>LArte</Nome>'.
        Stringa = "1234567890ìabcdefghijklmnopqrstuvwxyz<>,  .;:-_ùàòç°§+*[]èé^?=)(/&%$£!|\@" & Chr(34)

        Do While Not rrcd1.EOF
            Testo = rrcd1("testo").Value
            Dim C As String = ""
            Dim T As String
            For i = 1 To Len(Testo)
                T = Mid$(Testo, i, 1)
                Dim CARCAR As Integer = InStr(1, Stringa, LCase(T))
                If CARCAR <> 0 Then
                    C = C & T
                End If
            Next
            rrcd1("testo").Value = C
            rrcd1.Update()
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        ' Parsing runs again on the split rows, and its results feed SalvaRighe and the
        ' Ridimensiona layout steps before FineImport.
        LeggiFE()
        SalvaRighe()
        RidimensionaIntestazione()
        RidimensionaDettaglio()
        RidimensionaPiede()
        RidimensionaXML()
        DCProgetti.Focus()
        FineImport()
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds the parse state from the stored rows. The FE_ flags mark the section the current
    ''' row lies in, FI counts DatiRiepilogo blocks and the C_ arrays get one slot per NumeroLinea.
    ''' Each row is also passed to SotituisciDes and written back trimmed and without tabs.
    ''' </summary>
    Private Sub LeggiFE()

        F = 0
        ReDim C_NumeroLinea(F)
        ReDim C_Descrizione(F)
        ReDim C_Quantita(F)
        ReDim C_PrezzoUnitario(F)
        ReDim C_PrezzoTotale(F)
        ReDim C_AliquotaIVA(F)

        FE_header = False
        FE_IdInvia = False
        FE_For1 = False
        FE_Cliente = False
        FE_DatiGen = False
        FE_Corpo = False
        FE_Piede = False
        FE_RitFisc = False
        FE_Cassa = False

        FI = 0


        F = 0


        Dim Testo As String


        ' Rows with Id up to 2 are excluded, and the rest are read in Id order because the flags
        ' depend on tags arriving in document order.
        sql = "SELECT * from FatturaEl_" & NomePc & " where ID > 2 ORDER BY Id"
        rrcd0.Open(sql, cn, 1, 2)
        While Not rrcd0.EOF

            Testo = rrcd0("Testo").Value
            Testo = Trim(Testo)
            Testo = Replace(Testo, vbTab, "")
            C_Riga = rrcd0("ID").Value
            If (Testo Like "<DatiRitenuta" & "*") Then FE_RitFisc = True
            If (Testo Like "*" & "/DatiRitenuta" & "*") Then FE_RitFisc = False

            If (Testo Like "<DatiCassaPrevidenziale" & "*") Then FE_Cassa = True
            If (Testo Like "*" & "/DatiCassaPrevidenziale" & "*") Then FE_Cassa = False

            ' Closing tags are tested before opening tags, so a row such as
            ' '<DatiGenerali>x</DatiGenerali>' leaves the flag set.
            If (Testo Like "*" & "</FatturaElettronicaHeader" & ">" & "*") Then FE_header = False
            If (Testo Like "*" & "</IdTrasmittente" & ">" & "*") Then FE_IdInvia = False
            If (Testo Like "*" & "</CedentePrestatore" & ">" & "*") Then FE_For1 = False
            If (Testo Like "*" & "</CessionarioCommittente" & ">" & "*") Then FE_Cliente = False
            If (Testo Like "*" & "</DatiGenerali" & ">" & "*") Then FE_DatiGen = False

            If (Testo Like "*" & "</DettaglioLinee" & ">" & "*") Then FE_Corpo = False
            If (Testo Like "*" & "</DatiRiepilogo" & ">" & "*") Then FE_Piede = False

            If (Testo Like "*" & "<FatturaElettronicaHeader" & ">" & "*") Then FE_header = True
            If (Testo Like "*" & "<IdTrasmittente" & ">" & "*") Then FE_IdInvia = True
            If (Testo Like "*" & "<CedentePrestatore" & ">" & "*") Then FE_For1 = True
            If (Testo Like "*" & "<CessionarioCommittente" & ">" & "*") Then FE_Cliente = True
            If (Testo Like "*" & "<DatiGenerali" & ">" & "*") Then FE_DatiGen = True
            ' The body also opens on a row that is exactly '<DatiBeniServizi>'. FE_Corpo stays set
            ' until a closing DettaglioLinee tag.
            If (Testo Like "*" & "<DettaglioLinee" & ">" & "*") Or (Testo Like "<DatiBeniServizi" & ">") Then FE_Corpo = True

            If FE_Corpo = True Then
                Dim NumLinea As Integer = -1
                If (Testo Like "*" & "<NumeroLinea" & ">" & "*" & "</" & "NumeroLinea" & ">" & "*") Then
                    Dim I, F1 As Integer
                    I = InStr(1, Testo, "<NumeroLinea>")
                    I = InStr(I, Testo, ">")
                    F1 = InStr(I, Testo, "<" & "/")
                    NumLinea = Mid(Testo, I + 1, F1 - I - 1)
                End If
                ' A line number from 0 to MaxNumeroLinea resizes the arrays so their upper bound
                ' equals that number, and line N is stored at index N. Its summary fields are then
                ' reset to zero or empty.
                If NumLinea >= 0 AndAlso NumLinea <= MaxNumeroLinea Then

                    F = NumLinea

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
                End If
            End If

            If FE_Piede And (Testo Like "*" & "<DatiRiepilogo" & ">" & "*") Then FE_Piede = True
            ' Each opening DatiRiepilogo tag starts a new summary block counted in FI.
            If (Testo Like "*" & "<DatiRiepilogo" & ">" & "*") Then
                FE_Piede = True
                FI = FI + 1

            End If

            ' Once the customer section opens, the supplier flag is cleared, so the two sections
            ' are never both marked.
            If FE_Cliente Then FE_For1 = False

            ' This handler stays active for all later rows, so a failure in SotituisciDes or in
            ' the update does not stop the scan.
            On Error Resume Next
            Stringa = SotituisciDes(Testo, C_Riga)
            ' The row receives the trimmed, tab-free text; the result of SotituisciDes goes to
            ' Stringa instead.
            rrcd0("Testo").Value = Testo
            Testo = ""
            C_Riga = 0
            rrcd0.Update()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()


    End Sub

End Class
