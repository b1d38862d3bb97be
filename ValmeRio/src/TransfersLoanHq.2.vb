' Saves a money transfer as rows in a per-machine InserimentoProgetto table, taking its values
' from the form's text boxes. SalvaRiga derives an exchange rate from the gross and net amounts
' and converts the received amount back at that rate. It then inserts or overwrites the row booked
' on the transfer account. When bank charges are entered, it calls SalvaRigaOneri, which writes a
' companion row on the expense account under the same transaction number and office. Both routines
' share the rrcd1 recordset, so each must close it before the next one opens it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports ADODB
Imports stdole

Imports System.Data.OleDb
Partial Friend Class TransfersLoanHq
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These five boxes feed the calculation: grossbirr divided by NetTransferred gives the rate
    ''' shown in ExchangeRate, and received and Bankcharges are converted back at that rate.
    ''' </summary>
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents Bankcharges As System.Windows.Forms.TextBox
    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents received As System.Windows.Forms.TextBox

    Private Sub SalvaRiga()


        'Primo Movimento
        If IsNothing.IsNt(Numerotransazione.Text) = True Then Exit Sub
        ' An empty office falls back to Id_SedeGlobale, and that office becomes part of the lookup
        ' key below.
        If IsNothing.IsNt(Sede_Passaggio) = True Then Sede_Passaggio = Id_SedeGlobale


        ' With Option Strict Off both texts are converted to numbers implicitly, so empty or
        ' non-numeric text throws here before anything is written. Example: 5500 / 100 gives a
        ' rate of 55.
        ExchangeRate.Text = CDbl(grossbirr.Text / NetTransferred.Text)


        'calcola l'equivalente in euro dell'importo negativo (la banca trattiene sempre la stessa percentuale)
        C_received = CDbl(received.Text) / CDbl(ExchangeRate.Text)

        ' Continuing the example, a received amount of 5390 at rate 55 gives 98.00.
        C_received = Math.Round(C_received, 2)

        'riformatta in forma contabile
        C_Transferred = FormatNumber(NetTransferred.Text, 2)
        C_received = FormatNumber(C_received, 2)

        ' The shortfall between what was sent and what arrived is treated as the bank's cut, for
        ' example 100.00 - 98.00 = 2.00.
        C_bank = FormatNumber((C_Transferred - C_received), 2)
        ' With no charges entered, the whole net amount counts as received and no cut is kept.
        If IsNothing.IsNt(Bankcharges.Text) = True Then
            C_received = C_Transferred
            C_bank = 0

        End If

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Val turns the transaction number into a bare number for the SQL text. The match covers
        ' rows where the transfer account is on either side, so this finds the transfer row and
        ' never the charges row.
        sql = "select * from " & NomeTabella & " where (numerotransazione  = " & Val(Numerotransazione.Text) & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & ") and  (idconto = " & F_ContoInviiTraloco() & " or idcontocp = " & F_ContoInviiTraloco() & ")"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Try
        With rrcd1

            ' A missing row is created with its key fields. An existing row is overwritten in
            ' place, so saving again updates it rather than adding a duplicate.
            If .EOF = True Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione.Text
                .Fields("idsede").Value = Sede_Passaggio
            Else
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm


            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = F_ContoInviiTraloco()
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            .Fields("IdValuta").Value = C_Valuta_2_C


            ' For any currency other than 1001 the deposit keeps the amount as typed; for 1001 it
            ' takes the converted figure.
            If C_Valuta_2_C <> 1001 Then
                .Fields("importodepositi").Value = received.Text
            Else
                .Fields("importodepositi").Value = C_received
            End If

            .Fields("eurodepositi").Value = C_received
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' A negative deposit is stored as a positive withdrawal with the deposit set to zero,
            ' so each column holds only non-negative values. The euro pair below follows the same
            ' rule.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""

            .Fields("idprogetto").Value = C_progetto_Crendiconto_C

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            .Fields("idsede").Value = Sede_Passaggio


            .Fields("IdProgettoAdmin").Value = C_Contatto

            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            .Fields("IDContoCp").Value = C_ContoBanca_C


            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC


            ' The recordset is closed right after the update because SalvaRigaOneri reopens the
            ' same rrcd1 object.
            .Update()
            .Close()
        End With
        Catch
            ' On failure any pending add or edit is cancelled and rrcd1 is closed before the error
            ' is rethrown, so a later Open does not find it still open.
            If rrcd1.State <> ObjectStateEnum.adStateClosed Then
                If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
            Throw
        End Try

        ' The charges row is written only when a bank charge was entered, and only after the
        ' transfer row has saved without error.
        If IsNothing.IsNt(Bankcharges.Text) = False Then
            SalvaRigaOneri()
        Else

        End If

    End Sub
    ''' <summary>
    ''' Writes or overwrites the row for the bank charges under the same transaction number and
    ''' office, booked on C_ContoSpese_C with C_ContoBanca_C as the counterpart account.
    ''' </summary>
    Private Sub SalvaRigaOneri()


        If IsNothing.IsNt(Numerotransazione.Text) = True Then Exit Sub
        If IsNothing.IsNt(Sede_Passaggio) = True Then Sede_Passaggio = Id_SedeGlobale
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione.Text) & _
            " and idsede = " & Sede_Passaggio
        ' Excluding the transfer account on both sides selects the companion row rather than the
        ' one SalvaRiga wrote.
        sql = sql & vbCrLf & " and not idconto = " & F_ContoInviiTraloco() & " and not idcontocp = " & F_ContoInviiTraloco()
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        With rrcd1

            If .EOF = True Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione.Text
                .Fields("idsede").Value = Sede_Passaggio
            Else
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm



            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = "Expenses for Transfers "
            .Fields("IdValuta").Value = C_Valuta_2_C
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("importodepositi").Value = Bankcharges.Text
            ' The charge is converted at the rate SalvaRiga left in ExchangeRate, for example 110
            ' / 55 = 2.00.
            .Fields("eurodepositi").Value = Math.Round(Bankcharges.Text / ExchangeRate.Text, 2)


            ' For currency 1001, ValoreBanca replaces both amounts, overriding the converted
            ' figure.
            If C_Valuta_2_C = 1001 Then
                .Fields("importodepositi").Value = ValoreBanca
                .Fields("eurodepositi").Value = ValoreBanca

            End If

            ' The same sign rule as in SalvaRiga applies: negatives move to the withdrawal columns
            ' as positive values.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If


            .Fields("Ref_Nr").Value = ""

            .Fields("idprogetto").Value = C_progetto_Crendiconto_C

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            .Fields("idsede").Value = Sede_Passaggio

            .Fields("IdProgettoAdmin").Value = C_Contatto


            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            .Fields("IDContoCp").Value = C_ContoBanca_C

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC


            ' Closing leaves rrcd1 ready for the next save.
            .Update()

            .Close()
        End With

    End Sub
End Class
