' Records a purchase as accounting rows in a per-computer staging table and converts amounts using
' dated exchange rates. SalvaRigaAcquisto always writes one row for the main account. It writes a
' second, opposite-signed row for a counter account only when Acconti2 and C_contoCp2 are both
' filled. CambioInv looks up the rate valid on the purchase date in one of two rate tables. All of
' these routines depend on class-level state rather than parameters: the shared sql string, the
' connection cn, the recordsets rrcd1 and rrcd30, and the form controls.
Imports ADODB
Partial Class GestioneAcquisti_14
    Inherits System.Windows.Forms.Form

    Public WithEvents N_Pagamento1 As System.Windows.Forms.TextBox
    Public WithEvents N_Pagamento As System.Windows.Forms.TextBox
    ''' <summary>
    ''' SalvaRigaAcquisto pastes this text unquoted into its SQL and writes it into every row, so it
    ''' must hold a number.
    ''' </summary>
    Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Acconti As System.Windows.Forms.TextBox
    Public WithEvents EmolumentoNetto As System.Windows.Forms.TextBox
    Public WithEvents DCBItemB As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' CambioInv matches this text against isoValuta in the rate tables, and SalvaRigaAcquisto
    ''' passes it to Cambio.
    ''' </summary>
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Returns importo times the rate in force on DataAcquisti for the currency in DataCombo4,
    ''' rounded to 2 decimals. It returns 0 whenever an input, the rate row or the rate is missing,
    ''' so callers cannot tell "no rate" from a zero amount.
    ''' </summary>
    Private Function CambioInv(ByRef importo As Decimal) As Decimal
        Dim tasso As Decimal
        CambioInv = 0
        ' Both conditions are evaluated because VB's Or does not short-circuit, but neither one
        ' converts the text, so a non-date value safely exits.
        If Not IsDate(DataAcquisti.Text) Or IsNt(DataAcquisti) Then Exit Function
        If IsNt(DataCombo4.Text) Then Exit Function
        If IsNt(importo) Then Exit Function
        'controlla validità cambi.
        sql = " select * FROM "

        ' F_UsaUic decides which rate table is read; both tables are queried with the same inizio,
        ' fine, isoValuta and Tasso columns.
        If F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        ' Both bounds are inclusive: a period with inizio 01/03 and fine 31/03 matches purchase
        ' dates from 01/03 through 31/03.
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & "(inizio <" & StringaData(CDate(Me.DataAcquisti.Text)) & ""
        sql = sql & vbCrLf & "or inizio = " & StringaData(CDate(Me.DataAcquisti.Text)) & ")"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "(fine >" & StringaData(CDate(Me.DataAcquisti.Text)) & ""
        sql = sql & vbCrLf & "or fine = " & StringaData(CDate(Me.DataAcquisti.Text)) & ")"
        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & "("
        ' Single quotes are doubled so a quote in the combo text cannot end the literal. LIKE
        ' still treats % and _ typed by the user as wildcards.
        sql = sql & vbCrLf & "isoValuta like  '" & Replace(Me.DataCombo4.Text, "'", "''")
        sql = sql & "' )"
        ' When several periods cover the date, the one with the latest start comes first, and only
        ' that first row's rate is read.
        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Errors raised while opening the recordset still reach the caller; from here on, failing
        ' lines are skipped and the result stays 0.
        On Error Resume Next
        If rrcd30.EOF Or rrcd30.BOF Then
            CambioInv = 0
        Else
            If Not IsNt(rrcd30.Fields("Tasso").Value) Then tasso = rrcd30.Fields("Tasso").Value
            If IsNt(tasso) Then
                CambioInv = 0
            Else
                ' For example, importo 100 with Tasso 1.23456 gives 123.456, which rounds to
                ' 123.46.
                CambioInv = Math.Round(CDec(importo + 0) * tasso, 2)
            End If
        End If
        ' rrcd30 is a shared recordset and must be closed here, because ADODB raises an error if
        ' an already open recordset is opened again on the next call.
        rrcd30.Close()
    End Function
    ''' <summary>
    ''' Returns early when the transaction number, C_Contatto or the deposit text is empty.
    ''' Otherwise it converts Eurodepositi to Decimal under On Error Resume Next, so non-numeric
    ''' text raises no error.
    ''' </summary>
    Private Sub Aggiorna_Impegni()
        Dim Impegno As Decimal
        On Error Resume Next
        If IsNt(NumeroTransazione.Text) Then Exit Sub
        If IsNt(C_Contatto) Then Exit Sub
        If IsNt(Eurodepositi.Text) Then Exit Sub

        Impegno = CDec(Eurodepositi.Text)
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Inserts the purchase row and, when a down payment and its account are set, a balancing row.
    ''' The sign of each amount decides whether it lands in a deposit column or a withdrawal column.
    ''' </summary>
    Private Sub SalvaRigaAcquisto()
        If IsNt(NumeroTransazione.Text) Then Exit Sub
        ' This numeric check is what allows the text to be concatenated into the WHERE clause
        ' without quoting.
        If Not IsNumeric(NumeroTransazione.Text) Then Exit Sub

        ' Each computer writes to its own table, whose name is built from NomePc after it passes
        ' through Controlla_stringa.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & NumeroTransazione.Text & " and idsede = " & Id_SedeGlobale
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        With rrcd1
            ' The SELECT only provides an updatable keyset to append to; rows that already match
            ' the filter are neither changed nor removed.
            .AddNew()
            ' From here on, a field that cannot be assigned is silently skipped and Update still
            ' runs, so a row can be saved with some columns left unset.
            On Error Resume Next
            .Fields("NumeroTransazione").Value = NumeroTransazione.Text
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = DataAcquisti.Text
            .Fields("datafattura").Value = DataAcquisti.Text
            .Fields("DataReport").Value = DataReport.Text


            .Fields("idconto").Value = Cd_conto
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = N_Badge
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idContatto").Value = 0


            .Fields("IdValuta").Value = C_Valuta
            ' Currency codes above 1001 keep the original amount in the Importo columns and the
            ' converted amount in the euro columns, using Cambio with the DataReport date. Codes
            ' of 1001 or below fill only the euro columns.
            If C_Valuta > 1001 Then
                ' A positive amount is a deposit. Zero or a negative amount is negated into the
                ' withdrawal columns, so -50 stores 50 in ImportoPrelievi and Cambio's result
                ' times -1 in europrelievi.
                If eurodepositi.Text > 0 Then

                    .Fields("ImportoDepositi").Value = eurodepositi.Text
                    .Fields("eurodepositi").Value = Cambio(DataCombo4.Text, eurodepositi.Text + 0, DataReport.Text)
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                Else
                    ' conto deve essere d'avere
                    .Fields("europrelievi").Value = Cambio(DataCombo4.Text, eurodepositi.Text + 0, DataReport.Text) * -1
                    .Fields("ImportoPrelievi").Value = (eurodepositi.Text + 0) * -1
                    .Fields("eurodepositi").Value = 0
                    .Fields("ImportoDepositi").Value = 0
                End If
            Else
                ' For example, in the base currency 200 stores eurodepositi 200, while -200 stores
                ' europrelievi 200; every other amount column is 0.
                If Eurodepositi.Text > 0 Then
                    .Fields("eurodepositi").Value = eurodepositi.Text
                    .Fields("europrelievi").Value = 0
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("ImportoDepositi").Value = 0
                Else
                    ' conto deve essere d'avere
                    .Fields("ImportoDepositi").Value = 0
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = (eurodepositi.Text + 0) * -1
                End If
            End If
            ' Descriptions of up to 60 characters are stored whole; longer ones keep their first
            ' 60 characters.
            If Len(CampoDes.Text) < 61 Then
                .Fields("Description").Value = CampoDes.Text
            Else
                .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
            End If

            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogetto").Value = Cd_Progetto
            .Fields("Spunta").Value = 0

            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("idprogettorendiconto").Value = Cd_Progetto
            ' The counterpart account and contact are stored on the row, and IdGruppo is derived
            ' by Conto_Collegato from the account just written.
            .Fields("IDContoCp").Value = C_Conto
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = C_Contatto
            .Update()
            .Close()
        End With
        ' The balancing row is written only when both the down-payment amount and its account are
        ' non-empty.
        If Not IsNt(Acconti2.Text) And Not IsNt(C_contoCp2) Then
            ' This reopens the same sql string, so nothing may change the shared sql variable
            ' between the two inserts.
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            With rrcd1
                .AddNew()
                On Error Resume Next
                .Fields("NumeroTransazione").Value = NumeroTransazione.Text
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("NumeroTransazioneTemp").Value = ""
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                .Fields("DataReport").Value = DataReport.Text

                .Fields("idconto").Value = C_contoCp2
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = N_Badge
                .Fields("IdProgettoAdmin").Value = 0
                .Fields("idContatto").Value = 0


                .Fields("IdValuta").Value = C_Valuta
                If C_Valuta > 1001 Then
                    ' The sign rule is mirrored here: a positive down payment goes to the
                    ' withdrawal side, and zero or a negative one is negated into deposits.
                    If Acconti2.Text > 0 Then
                        ' conto deve essere d'avere
                        .Fields("ImportoDepositi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("ImportoPrelievi").Value = Acconti2.Text
                        .Fields("europrelievi").Value = Cambio(DataCombo4.Text, Acconti2.Text + 0, DataReport.Text)
                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("eurodepositi").Value = Cambio(DataCombo4.Text, Acconti2.Text + 0, DataReport.Text) * -1
                        .Fields("ImportoDepositi").Value = (Acconti2.Text + 0) * -1
                    End If
                Else

                    ' For example, in the base currency an Acconti2 of 30 stores europrelievi 30,
                    ' while -30 stores eurodepositi 30.
                    If Acconti2.Text > 0 Then
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Acconti2.Text
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("ImportoDepositi").Value = 0
                    Else
                        .Fields("ImportoDepositi").Value = 0
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("eurodepositi").Value = (Acconti2.Text + 0) * -1
                        .Fields("europrelievi").Value = 0
                    End If
                End If

                If Len(CampoDes.Text) < 61 Then
                    .Fields("Description").Value = CampoDes.Text
                Else
                    .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = Ref_Nr.Text
                .Fields("IdProgettoAdmin").Value = 0
                .Fields("idprogetto").Value = Cd_Progetto
                .Fields("Spunta").Value = 0

                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 0
                .Fields("IdProgettoAdmin").Value = 0
                .Fields("idprogettorendiconto").Value = Cd_Progetto
                .Fields("IDContoCp").Value = C_Conto
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("IDContattoCp").Value = C_Contatto
                ' Update commits the second row under the same transaction number and site as the
                ' first row, so the two rows can be matched by those fields.
                .Update()
                .Close()
            End With
        End If
    End Sub
End Class
