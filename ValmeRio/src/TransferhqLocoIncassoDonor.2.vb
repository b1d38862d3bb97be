' Saves one row of a transaction form into a per-computer table whose name is
' "InserimentoProgetto" plus Controlla_stringa(NomePc). Each save looks the row up by transaction
' number and Id_SedeGlobale, and adds the row if it is not found. Both methods reuse the shared
' rrcd1 recordset and the shared sql and NomeTabella strings, so each call must leave rrcd1 closed
' for the next one. The two methods fill the same fields from the form and differ only in the
' transaction-number control and in how the account and counter-account are chosen.
Imports ADODB
Partial Friend Class TransferhqLocoIncassoDonor
    Inherits System.Windows.Forms.Form

    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label




    ''' <summary>
    ''' Saves the in-place collection row. The bank account depends on the currency, and the
    ''' counter-account comes from F_AvereIntroitiLocoDonor().
    ''' </summary>
    Private Sub SalvaRigaIncassoInLoco()

        ' Nothing is saved, and no recordset is opened, when IsNt reports the transaction number
        ' text.
        If IsNt(Me.NumerotransazioneIncasso.Text) = True Then Exit Sub

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Val turns non-numeric text into 0, so bad input searches for transaction 0 rather than
        ' failing here.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Me.NumerotransazioneIncasso.Text) & " and idsede = " & Id_SedeGlobale

        ' A keyset cursor with optimistic locking is needed so the rows can be added or edited in
        ' place and written back with Update.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Try
        With rrcd1
            ' EOF means no row matches, so a new one is created. The key fields are written only
            ' on insert, and an existing row keeps its key.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Me.NumerotransazioneIncasso.Text
                .Fields("idsede").Value = Id_SedeGlobale
            End If

            .Fields("IdSedeAmm").Value = Me.C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""


            .Fields("dataTransazione").Value = Me.Iddate.Text
            .Fields("dataFattura").Value = Me.Iddate.Text
            .Fields("DataReport").Value = Me.Iddate.Text
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Me.Description.Text

            .Fields("IdValuta").Value = Me.C_Valuta_2

            ' The test reads back the currency just stored. When IdValuta is 1001 the row is
            ' booked to C_contobanca, and any other value books it to C_ContoInvio.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("idconto").Value = Me.C_contobanca
            Else
                .Fields("idconto").Value = Me.C_ContoInvio
            End If

            .Fields("importodepositi").Value = Me.grossbirr.Text
            .Fields("eurodepositi").Value = Me.NetTransferred.Text
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' A negative gross amount is turned into a withdrawal. For example, gross -50 and net
            ' -2 become prelievi 50 and 2, with both deposits set to 0 and the description
            ' replaced.
            If .Fields("importodepositi").Value < 0 Then

                .Fields("Description").Value = "Change of currency"

                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1

                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = Me.C_ProgettoRendiconto

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto

            .Fields("IDContoCp").Value = F_AvereIntroitiLocoDonor()
            ' This must come after idconto is set, because the group is derived from the account
            ' chosen above.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
            'CONFLITTO ****-0*
            .Fields("IdSedeAmm").Value = C_SedeAmm
            ' Update writes the row, and Close releases rrcd1 before the Finally block runs.
            .Update()
            .Close()
        End With
        Finally
            ' If an error stops the save early, a pending edit is cancelled so no partial row is
            ' written. The recordset is closed so the next call can open rrcd1 again.
            If rrcd1.State = ObjectStateEnum.adStateOpen Then
                If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same save as SalvaRigaIncassoInLoco, but it is keyed by the Numerotransazione control. It
    ''' always books to C_contobanca, with C_ContoTransfers as the counter-account, whatever the
    ''' currency.
    ''' </summary>
    Private Sub SalvaRiga()


        ' When IsNt reports the transaction number text, the method exits before touching the
        ' database.
        If IsNt(Me.Numerotransazione.Text) = True Then Exit Sub

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Me.Numerotransazione.Text) & " and idsede = " & Id_SedeGlobale

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        Try
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Me.Numerotransazione.Text
                .Fields("idsede").Value = Id_SedeGlobale
            End If

            .Fields("IdSedeAmm").Value = Me.C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""


            .Fields("dataTransazione").Value = Me.Iddate.Text
            .Fields("dataFattura").Value = Me.Iddate.Text
            .Fields("DataReport").Value = Me.Iddate.Text
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Me.Description.Text

            .Fields("IdValuta").Value = Me.C_Valuta_2

            .Fields("importodepositi").Value = Me.grossbirr.Text
            .Fields("eurodepositi").Value = Me.NetTransferred.Text
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' A negative amount swaps deposit for withdrawal in the same way as the in-place
            ' collection save.
            If .Fields("importodepositi").Value < 0 Then

                .Fields("Description").Value = "Change of currency"

                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1

                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = Me.C_ProgettoRendiconto

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
            .Fields("idconto").Value = C_contobanca

            .Fields("IDContoCp").Value = C_ContoTransfers
            ' This depends on idconto having been fixed to C_contobanca on the line before.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
            'CONFLITTO ****-0*
            .Fields("IdSedeAmm").Value = Me.C_SedeAmm
            .Update()
            .Close()
        End With
        Finally
            ' Cleanup after an error: a pending edit is cancelled and the shared recordset is
            ' closed so later saves can reuse it.
            If rrcd1.State = ObjectStateEnum.adStateOpen Then
                If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
        End Try

    End Sub

End Class
