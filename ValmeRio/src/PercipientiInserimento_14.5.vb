' Validates the entry form and, once every check passes, records salaries through RegistraStipendi
' and then empties the per-machine header table and the working table. Each failed check shows a
' message, sets the shared Errore_Dati flag and leaves at once, so the first failing check is the
' one reported. A second routine adds one rounding row to the open rrcd4 recordset, taking its
' account from row 17 of tabellacontiutili and placing the amount on the deposit or withdrawal
' side according to its sign.
Imports ADODB

Partial Friend Class PercipientiInserimento_14
    Inherits System.Windows.Forms.Form


    Private Sub Registra()
        'Controllo data
        If Not Combo1.Text = "Debito" And Not Combo1.Text = "Credito" Then
            ' Combo1 must read exactly "Debito" or "Credito"; any other text, including empty,
            ' stops registration.
            MsgBox(S_DebitoCredito(), MsgBoxStyle.OkOnly)
            Errore_Dati = True
            Exit Sub
        End If
        If Not IsDate(DataPercipienti.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
            DataPercipienti.Focus()
            Errore_Dati = True
            Exit Sub
        End If

        If IsNt(C_Contatto) Or IsNt(C_SedeCompetenza) Or IsNt(C_Valuta) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            Errore_Dati = True
            Exit Sub
        End If

        'Controllo data
        If ControllaDate(CDate(DataPercipienti.Text), CDate(Me.DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
            DataPercipienti.Focus()
            Errore_Dati = True
            Exit Sub
        End If

        If Not IsNt(C_Contatto) Then

            ' Two account ids are derived from the contact before registration; both lookups
            ' receive it through Variabile_passaggio.
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        Else
            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            Errore_Dati = True
            Exit Sub
        End If

        If IsNt(C_ProgettoRendiconto) Then

            MsgBox(S_NonCompleto(), MsgBoxStyle.OkOnly)
            Errore_Dati = True
            Exit Sub
        End If
        If Not IsNumeric(Emolumentolordo.Text) Then
            MsgBox(S_ErrImporto(), MsgBoxStyle.OkOnly)
            Errore_Dati = True
            Exit Sub
        End If

        ' registra
        RegistraStipendi()
        ' Runs after RegistraStipendi, clearing the header table whose name ends in NomePc and the
        ' working table so no rows from this entry remain.
        EseguiSqlComm("delete  from PercipientiTesta" + NomePc)
        EseguiSqlComm("delete  from " + Tabella_Percipienti)
    End Sub

    ''' <summary>
    ''' rrcd4 must already be open and updatable; iii becomes the transaction number, and the local
    ''' C_Conto hides any outer variable of that name.
    ''' </summary>
    Private Sub Registra_arrotondamento(ByRef V_Arrotondamento As Decimal, ByRef iii As Double)
        Dim C_Conto As Integer
        If IsNt(V_Arrotondamento) Then
            Exit Sub
        End If
        ' A missing row or a null idconto shows a warning and adds no row.
        rrcd22.Open("select * from tabellacontiutili where id = 17", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd22.EOF AndAlso Not IsDBNull(rrcd22("idconto").Value) Then
            C_Conto = rrcd22("idconto").Value
            rrcd22.Close()
        Else
            rrcd22.Close()
            MsgBox(S_WarnMancaArr(), MsgBoxStyle.Critical)
            Exit Sub
        End If
        If IsNt(C_Conto) Then
            MsgBox(S_WarnMancaArr(), MsgBoxStyle.Critical)
            Exit Sub
        Else

            Dim tmpLng As Double
            With rrcd4
                .AddNew()
                .Fields("idsedeamm").Value = C_SedeAmm
                .Fields("idsedecompetenza").Value = C_SedeCompetenza
                .Fields("idprogetto").Value = 10000001
                .Fields("dataTransazione").Value = DataPercipienti.Text
                .Fields("Description").Value = "Arrotondamento " + DataReport.Text
                .Fields("Ref_Nr").Value = ""
                If (Not IsDBNull(NrPr.Text)) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If


                .Fields("idconto").Value = C_Conto

                ' IdGruppo is the account linked to the rounding account by Conto_Collegato.
                tmpLng = Conto_Collegato(.Fields("idconto").Value)


                .Fields("IdGruppo").Value = tmpLng
                .Fields("idContatto").Value = 0


                .Fields("DataReport").Value = DataReport.Text


                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                ' The sign picks the side: for example -0.03 gives europrelievi 0.03 and
                ' eurodepositi 0, while 0.03 gives eurodepositi 0.03.
                If V_Arrotondamento > 0 Then
                    .Fields("eurodepositi").Value = V_Arrotondamento
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("europrelievi").Value = V_Arrotondamento * -1
                    .Fields("eurodepositi").Value = 0
                End If

                .Fields("IdValuta").Value = C_Valuta

                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                ' From here on, errors in the remaining field writes are passed over without a
                ' message; errors in Update are passed to the caller.
                On Error Resume Next
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0

                ' Only for currency 1001 are the euro amounts copied into importodepositi and
                ' importoprelievi; otherwise both stay 0, and DValuta and AValuta end as 0 in
                ' either case.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If
                .Fields("DValuta").Value = .Fields("importodepositi").Value * 0
                .Fields("AValuta").Value = .Fields("importoprelievi").Value * 0
                On Error GoTo 0
                .Update()
            End With

        End If

    End Sub

End Class
