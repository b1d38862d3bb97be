' Moves the invoice data held in the form's C_ fields and arrays into the per-machine staging
' table FE_Temp<NomePc>, and shows the XML table FatturaEl_<NomePc> in a grid. SalvaRighe finds
' the contact, currency and country IDs, then writes one staged row per detail line, with the
' header, payment and withholding data on row 1 only. It then lays the VAT summary entries over
' rows 1..FI, deletes empty rows and spreads VAT rounding gaps across the lines. It needs F, FI
' and the C_ arrays filled first, and the shared recordsets rrcd0 and rrcd1 closed, because ADO
' will not open a recordset that is already open. RidimensionaXML binds the XML table to DataGrid5
' and then calls FormattaXML to colour its columns and lock them.
Imports ADODB
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView
Imports System.ComponentModel
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports System.Threading, System.Globalization
Imports Microsoft.VisualBasic.FileIO

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    Private Sub SalvaRighe()

        On Error GoTo L0
        ' C_Valuta is the ID of the Valute row whose Descrizione matches C_ISOVal through
        ' CaricaLikeStr, and it is written to IdValuta on every staged row.
        C_Valuta = CaricaLikeStr("Valute", "ID", "Descrizione", C_ISOVal)
        C_DataTransazione = C_Data

        DataDoc.Text = C_Data
        Data.Text = C_Data
        Data_report.Text = C_Data

        ' The contact is searched by VAT number, then by tax code, then by company name. Each step
        ' runs only while C_Contatto is still empty, and errors are ignored here, so a failed
        ' lookup just leaves it empty for the next try.
        On Error Resume Next
        If IsNt(C_Contatto) Then
            Stringa = C_Codice
            C_Contatto = CaricaValore("Contatti", "IdContatto", "PartitaIva", Stringa)
        End If
        If IsNt(C_Contatto) Then
            Stringa = C_CodiceFiscale
            C_Contatto = CaricaValore("Contatti", "IdContatto", "Codicefiscale", Stringa)
        End If
        ' For a person, surname and first name are joined, so "Rossi" and "Mario" give "Rossi
        ' Mario". The result is used as the company name only when C_NomeSocietà is empty. With no
        ' surname, the result starts with a space.
        C_NomeCognome = ""
        If Not IsNt(C_cognome) Then C_NomeCognome = C_cognome
        If Not IsNt(C_Nome) Then C_NomeCognome = C_NomeCognome & " " & C_Nome
        If Not IsNt(C_NomeCognome) Then _
        If IsNt(C_NomeSocietà) Then C_NomeSocietà = C_NomeCognome
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_NomeSocietà)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "NomeSocietà", Stringa)
        End If
        On Error GoTo L0
        ' When a contact is found, its stored name replaces the one shown on the form. Its IRPEF
        ' and cassa accounts are read for IdContoRF and IdContoCassa on row 1.
        If Not IsNt(C_Contatto) Then
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto) 'carica la denominazione della fattura
            C_ContoIrpef = FF_Irpef(C_Contatto)
            C_ContoCassa = FF_InpsP(C_Contatto)
        End If
        ' Single quotes in C_Nazione are doubled so the SQL literal stays valid. The trailing %
        ' matches any state whose code starts with C_Nazione, and the lowest IdStato wins; no
        ' match gives 0.
        rrcd0.Open("SELECT * From Stati where IdNazionaleStato like '" & Replace(C_Nazione, "'", "''") & "%' order by IdStato", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            C_StatoAn = rrcd0.Fields("idstato").Value
        Else
            C_StatoAn = 0
        End If
        rrcd0.Close()
        TFatt.Text = FormatNumber(C_ImportoTotaleDocumento)
        sql = "SELECT * FROM  FE_Temp" & NomePc
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Rows are added with Id 1..F. Row 1 carries the document header, the first detail line
        ' and the payment and withholding data, and it also fills the form controls. Later rows
        ' carry only their own line, with IdContatto set to 0.
        For i = 1 To F
            rrcd1.AddNew()
            rrcd1.Fields("Id").Value = i
            If i = 1 Then
                rrcd1.Fields("IdPaese").Value = C_IdPaese
                rrcd1.Fields("IdCodice").Value = C_Codice
                rrcd1.Fields("FormatoTrasmissione").Value = C_FormatoTrasmissione
                rrcd1.Fields("CodiceDestinatario").Value = C_CodiceDestinatario
                rrcd1.Fields("PartitaIva").Value = C_Codice
                rrcd1.Fields("CodiceFiscale").Value = C_CodiceFiscale
                rrcd1.Fields("NomeSocietà").Value = C_NomeSocietà
                rrcd1.Fields("Indirizzo").Value = C_Indirizzo
                rrcd1.Fields("CAP").Value = C_CAP
                rrcd1.Fields("Città").Value = C_Città
                rrcd1.Fields("StatoOProvincia").Value = C_StatoOProvincia
                rrcd1.Fields("Nazione").Value = C_Nazione
                rrcd1.Fields("IdPaesePIVA").Value = C_IdPaese1
                rrcd1.Fields("IdParIvaC").Value = C_IdParIvaC
                rrcd1.Fields("TipoDocumento").Value = C_TipoDocumento
                rrcd1.Fields("ISOVal").Value = C_ISOVal
                rrcd1.Fields("Data").Value = C_Data
                rrcd1.Fields("Numero").Value = C_Numero
                Dim Ctd As Decimal = C_ImportoTotaleDocumento
                rrcd1.Fields("ImportoTotaleDocumento").Value = Ctd
                rrcd1.Fields("Causale").Value = C_Causale
                Stringa = i
                rrcd1.Fields("NumeroLinea").Value = C_NumeroLinea(i)
                rrcd1.Fields("Descrizione").Value = C_Descrizione(i)
                rrcd1.Fields("Quantita").Value = C_Quantita(i)
                rrcd1.Fields("PrezzoUnitario").Value = C_PrezzoUnitario(i)
                rrcd1.Fields("PrezzoTotale").Value = C_PrezzoTotale(i)
                rrcd1.Fields("AliquotaIVA").Value = C_AliquotaIVA(i)
                ' QuotaIVA is the line's VAT rounded to cents: 123.45 at 22% gives 27.159, stored
                ' as 27.16. Summed rounded values can miss the summary Imposta by a cent, which
                ' the check at the end corrects.
                rrcd1.Fields("QuotaIVA").Value = Math.Round(C_PrezzoTotale(i) * C_AliquotaIVA(i) / 100, 2)
                ' These summary fields, taken from index 1, are written again by the VAT summary
                ' pass below whenever FI is at least 1.
                rrcd1.Fields("AliquotaIVAT").Value = C_AliquotaIVA(1)
                ' A DBNull amount is turned into 0 before it is assigned to a Decimal, because
                ' converting DBNull to Decimal raises an error.
                If IsDBNull(C_ImponibileImporto(1)) Then C_ImponibileImporto(1) = 0
                Stringa = C_ImponibileImporto(1)
                Dim C_ImponibileImp As Decimal = C_ImponibileImporto(1)
                rrcd1.Fields("ImponibileImporto").Value = C_ImponibileImp
                If IsDBNull(C_Imposta(1)) Then C_Imposta(1) = 0
                Dim Impo_Cimp As Decimal = C_Imposta(1)
                rrcd1.Fields("Imposta").Value = Impo_Cimp
                rrcd1.Fields("EsigibilitaIVA").Value = C_EsigibilitaIVA(i)
                rrcd1.Fields("RiferimentoNormativo").Value = C_RiferimentoNormativo(i)
                rrcd1.Fields("CondizioniPagamento").Value = C_CondizioniPagamento
                rrcd1.Fields("ModalitaPagamento").Value = C_ModalitaPagamento
                rrcd1.Fields("DataScadenzaPagamento").Value = C_DataScadenzaPagamento
                Dim Imp_pg As Decimal = C_ImportoPagamento
                rrcd1.Fields("ImportoPagamento").Value = Imp_pg
                rrcd1.Fields("IBAN").Value = C_IBAN
                Dim Giorni As Integer
                ' GG and GG1 show the payment term in days. A due date 30 days after the document
                ' date gives 30, and a due date on or before it gives 0.
                Giorni = DateDiff(DateInterval.Day, C_Data, C_DataScadenzaPagamento)
                If Giorni > 0 Then
                    GG.Text = Giorni
                    GG1.Text = Giorni
                Else
                    GG.Text = "0"
                    GG1.Text = "0"
                End If
                rrcd1.Fields("DataTransazione").Value = C_Data
                rrcd1.Fields("DataReport").Value = C_Data
                rrcd1.Fields("NumeroTransazione").Value = 0
                rrcd1.Fields("IdSede").Value = 0
                rrcd1.Fields("IdContatto").Value = C_Contatto
                rrcd1.Fields("IdValuta").Value = C_Valuta
                rrcd1.Fields("IdProgettoRendiconto").Value = 0
                rrcd1.Fields("IdProgetto").Value = 0
                rrcd1.Fields("IdConto").Value = 0
                rrcd1.Fields("IdContoIva").Value = 0
                rrcd1.Fields("IdTraiva").Value = 0
                Nomesocietà.Text = C_NomeSocietà
                Intestatario.Text = C_NomeSocietà
                ' From here to the end of the row 1 fields errors are skipped; after them errors
                ' jump to L0 again.
                On Error Resume Next
                If Not IsNt(C_Contatto) Then
                    C_Pagamento = CaricaValore("Contatti", "IDPagamento", "Idcontatto", C_Contatto)
                End If
                If Not IsNt(C_Pagamento) Then
                    DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
                End If
                ConPag.Text = DataPagamto.Text
                ' The branch is fixed at 1, so DataSede always shows the città of sede 1.
                C_SedeAn = 1
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAn)
                Indirizzo.Text = C_Indirizzo
                DataCombo1.Text = C_Città
                DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_StatoAn)
                statooprovincia.Text = C_StatoOProvincia
                Cap.Text = C_CAP
                p_iva.Text = C_Codice
                Codice_fiscale.Text = C_CodiceFiscale
                If Not IsNt(C_IBAN) Then
                    IBAN.Text = C_IBAN
                    ' Bank fields are split from the IBAN only when Cin is still empty, so values
                    ' already on the form are kept. Cin takes chars 3-5, Abi 6-10, Cab 11-15, and
                    ' C_Corrente everything after char 15, which is 12 chars for a 27-char IBAN.
                    If IsNt(Cin.Text) Then
                        Cin.Text = Mid(C_IBAN, 3, 3)
                        Abi.Text = Mid(C_IBAN, 6, 5)
                        Cab.Text = Mid(C_IBAN, 11, 5)
                        C_Corrente.Text = Microsoft.VisualBasic.Right(C_IBAN, Microsoft.VisualBasic.Len(C_IBAN) - 15)
                    End If
                End If
                On Error Resume Next
                rrcd1.Fields("RitFisc").Value = C_RitFisc
                rrcd1.Fields("AlRitFisc").Value = C_AliqRF
                rrcd1.Fields("CausaleRF").Value = C_CausRF
                rrcd1.Fields("TipoCassa").Value = C_TipoCassa
                rrcd1.Fields("AlCassa").Value = C_AlCassa
                rrcd1.Fields("ImportoCassa").Value = C_ImportoCassa
                rrcd1.Fields("ImponibileCassa").Value = C_ImponibileCassa
                rrcd1.Fields("AliquotaIVACassa").Value = C_AliquotaIVACassa
                rrcd1.Fields("RitCassa").Value = C_RitCassa
                rrcd1.Fields("IdContoRF").Value = C_ContoIrpef
                rrcd1.Fields("IdContoCassa").Value = C_ContoCassa
                On Error GoTo L0
            Else
                ' Unlike row 1, null price, total and rate values are replaced by 0 here before
                ' QuotaIVA is computed from them.
                rrcd1.Fields("NumeroLinea").Value = C_NumeroLinea(i)
                rrcd1.Fields("Descrizione").Value = C_Descrizione(i)
                rrcd1.Fields("Quantita").Value = C_Quantita(i)
                If IsDBNull(C_PrezzoUnitario(i)) Then C_PrezzoUnitario(i) = 0
                rrcd1.Fields("PrezzoUnitario").Value = C_PrezzoUnitario(i)
                If IsDBNull(C_PrezzoTotale(i)) Then C_PrezzoTotale(i) = 0
                rrcd1.Fields("PrezzoTotale").Value = C_PrezzoTotale(i)
                If IsDBNull(C_AliquotaIVA(i)) Then C_AliquotaIVA(i) = 0
                rrcd1.Fields("AliquotaIVA").Value = C_AliquotaIVA(i)
                rrcd1.Fields("QuotaIVA").Value = Math.Round(C_PrezzoTotale(i) * C_AliquotaIVA(i) / 100, 2)
                rrcd1.Fields("DataTransazione").Value = C_Data
                rrcd1.Fields("NumeroTransazione").Value = 0
                rrcd1.Fields("IdSede").Value = 0
                rrcd1.Fields("IdContatto").Value = 0
                rrcd1.Fields("IdValuta").Value = C_Valuta
                rrcd1.Fields("IdProgettoRendiconto").Value = 0
                rrcd1.Fields("IdProgetto").Value = 0
                rrcd1.Fields("IdConto").Value = 0
                rrcd1.Fields("IdContoIva").Value = 0
                rrcd1.Fields("IdTraiva").Value = 0
            End If
            rrcd1.Update()
        Next i
        rrcd1.Close()
        ' rrcd2 points at the same recordset object as rrcd1. It is reopened in ID order so that
        ' the walk below matches the IDs just written.
        Dim rrcd2 As Recordset = rrcd1
        sql = "SELECT * FROM  FE_Temp" & NomePc & " ORDER BY ID"
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The i-th VAT summary entry (rate, taxable amount, tax, chargeability, legal reference)
        ' is written onto the i-th staged row in ID order. Summaries therefore sit on rows 1..FI
        ' next to the detail lines, and at least FI staged rows must exist.
        For i = 1 To FI
            If i <= FI Then
                rrcd2.Fields("AliquotaIVAT").Value = C_AliquotaIVAP(i)
                rrcd2.Fields("ImponibileImporto").Value = C_ImponibileImporto(i)
                rrcd2.Fields("Imposta").Value = C_Imposta(i)
                rrcd2.Fields("EsigibilitaIVA").Value = C_EsigibilitaIVA(i)
                rrcd2.Fields("RiferimentoNormativo").Value = C_RiferimentoNormativo(i)
            End If
            rrcd2.Update()
            rrcd2.MoveNext()
        Next i
        rrcd2.Close()
        ' Rows after the first that have no description are removed; row 1 is kept because it
        ' holds the header. If row 1 has no description, it takes the highest non-null description
        ' among rows whose PrezzoTotale plus QuotaIVA is not zero.
        sql = "DELETE FROM  FE_Temp" & NomePc
        sql = sql & vbCrLf & "     WHERE Id > 1 and Descrizione Is NULL"
        cn.Execute(sql)
        sql = "IF (SELECT  Descrizione FROM FE_Temp" & NomePc & " where id = 1)"
        sql = sql & vbCrLf & "      Is NULL UPDATE FE_Temp" & NomePc & " SET Descrizione ="
        sql = sql & vbCrLf & "      (SELECT  MAX(Descrizione) FROM FE_Temp" & NomePc & " where Not Descrizione Is null AND NOT (PrezzoTotale+QuotaIVA) =0)  where id = 1"
        cn.Execute(sql)
        'sotto c'e' ancora un check sull'iva
        sql = " SELECT AliquotaIVA, SUM(QuotaIVA) AS Expr1,"
        sql = sql & vbCrLf & " (SELECT        Imposta"
        sql = sql & vbCrLf & "   FROM            FE_Temp" & NomePc & " AS F1"
        sql = sql & vbCrLf & "   WHERE        (AliquotaIVAT = F.AliquotaIVA)) AS Expr2, "
        sql = sql & vbCrLf & " (SELECT        Imposta"
        sql = sql & vbCrLf & "   FROM            FE_Temp" & NomePc & " AS F1"
        sql = sql & vbCrLf & "   WHERE        (AliquotaIVAT = F.AliquotaIVA)) - SUM(QuotaIVA)  AS Differenza"
        sql = sql & vbCrLf & " FROM            FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & " GROUP BY AliquotaIVA"
        sql = sql & vbCrLf & " HAVING        (Not"
        sql = sql & vbCrLf & " ((SELECT        Imposta"
        sql = sql & vbCrLf & "     FROM            FE_Temp" & NomePc & " AS F1"
        sql = sql & vbCrLf & "     WHERE        (AliquotaIVAT = F.AliquotaIVA)) = SUM(QuotaIVA)))"
        SalvaInTxtComando(sql)
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' For each mismatched rate, the difference is added to that rate's line with the largest
        ' QuotaIVA, which is the first row in descending order, so the lines then add up to the
        ' summary tax. A comma in the rate is replaced by a dot so that, for example, 22,5 becomes
        ' a valid SQL number.
        Do While Not rrcd0.EOF
            sql = " SELECT AliquotaIVA, QuotaIVA FROM   FE_Temp" & NomePc
            Stringa = rrcd0.Fields("AliquotaIVA").Value
            Stringa = Replace(Stringa, ",", ".")
            sql = sql & vbCrLf & " WHERE   AliquotaIVA =" & Stringa
            sql = sql & vbCrLf & " Order BY QuotaIva Desc"
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields("QuotaIVA").Value = rrcd1.Fields("QuotaIVA").Value + rrcd0.Fields("Differenza").Value
            rrcd1.Update()
            rrcd1.Close()
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' RidimensionaDettaglio runs only when every step above succeeded. Any trapped error goes
        ' to L0 instead, which calls Close_rrcd and RiletturaXML.
        RidimensionaDettaglio()
        Exit Sub
L0:
        Close_rrcd()
        RiletturaXML() 'ImportaFE
    End Sub

    ''' <summary>
    ''' Reads FatturaEl_&lt;NomePc&gt; in ID order through cs2 into an in-memory DataTable, so the
    ''' grid stays filled after cs2 is closed. Errors show their message and then resume at the next
    ''' statement, so one failed step does not stop the rest.
    ''' </summary>
    Public Sub RidimensionaXML()
        On Error GoTo L0
        sql = " Select *"
        sql = sql & vbCrLf & " FROM FatturaEl_" & NomePc & " As F"
        sql = sql & vbCrLf & " ORDER BY ID"
        Apri_Cs2()
        Dim dt As New DataTable()
        Command05 = cs2.CreateCommand
        Command05.CommandText = sql
        dt.Clear()
        ' Load reads the whole result before the command is disposed, so disposing it right after
        ' does not cut the data short.
        dt.Load(Command05.ExecuteReader())
        Command05.Dispose()
        DataGrid5.InitializeLifetimeService()
        Dim bsCarichi As New BindingSource(dt, Nothing)
        DataGrid5.ReadOnly = False 'inizio a mettere apposto la struttura per permettere di salvare....
        DataGrid5.DataSource = bsCarichi
        If Not DataGrid5.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In DataGrid5.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                ' The font size is given in pixels because GraphicsUnit.Pixel is used, not points.
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next col
        End If
        DataGrid5.RowTemplate.Height = 19
        cs2.Close()
        DataGrid5.Refresh()
        FormattaXML()
        ' The column changes are skipped without error if the grid has too few columns. Column 0
        ' is hidden and column 1 is set to 1000 pixels wide.
        On Error Resume Next
        DataGrid5.Columns(0).Visible = False
        DataGrid5.Columns(1).Width = 1000    'la 0 e' l'id che non viene cancellato in caso di update immagino....
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Paints every column light yellow and marks each column read-only. The grid-level ReadOnly
    ''' flag is cleared first, and the per-column flags set after it are what stop the cells from
    ''' being edited.
    ''' </summary>
    Private Sub FormattaXML()
        On Error Resume Next
        With DataGrid5
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
        End With
        DataGrid5.ReadOnly = False
        With DataGrid5
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next i
        End With
    End Sub
End Class
