' Loads the first row of DataGrid1 as the origin entry. It selects that row, reads its
' idtransazione, and opens the matching record in the TempLgg table whose name ends with NomePc.
' Description, project, site, account, badge, group and amounts are then copied into form controls
' and the Origine variables, but only when the record's two transaction numbers match.
Partial Class M_RipartisciCor
    Inherits System.Windows.Forms.Form


    Private Sub VisualizzaPrimaRiga()
        Dim Ts As New ADODB.Recordset
        Dim ImportoStorno As Double
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        DataGrid1.Rows(0).Selected = True
        ' These are reset first, so a missing or unmatched record leaves zeroes and an empty combo
        ' instead of the previous row's values.
        N_rigaStorno = 0
        C_ContoOrigine = 0
        C_IdGruppoOrigine = 0
        DataCombo1.Text = ""
        N_rigaStorno = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        If IsNt(N_rigaStorno) = True Then Exit Sub
        Ts.Open("Select * from TempLgg" & NomePc & " where idtransazione=" & N_rigaStorno, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        ' The Then branch is empty, so fields load only when numerotransazione equals
        ' NumeroTransazioneStorno.
        If Not Ts.Fields("numerotransazione").Value = Ts.Fields("NumeroTransazioneStorno").Value Then
        Else
            If IsNt(Ts.Fields("Description").Value) = False Then DescrizioneOrigine.Text = Ts.Fields("Description").Value
            If IsNt(Ts.Fields("idprogetto").Value) = False Then
                C_progettoOrigine = Ts.Fields("idprogetto").Value
                ' idprogettorendiconto is read only when idprogetto is not null.
                C_progettorendicontoOrigine = Ts.Fields("idprogettorendiconto").Value
            End If
            If IsNt(Ts.Fields("idsedeamm").Value) = False Then
                C_sedeAmmOrigine = Ts.Fields("idsedeamm").Value
                If IsNt(C_sedeAmmOrigine) = False Then
                    sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)

                End If
            End If
            If IsNt(Ts.Fields("idconto").Value) = False Then
                C_ContoOrigine = Ts.Fields("idconto").Value
                DataCombo1.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoOrigine)
            Else
                ' A null account clears DcBItem; DataCombo1 was already cleared above.
                C_ContoOrigine = 0
                DcBItem.Text = ""

            End If

            If IsNt(Ts.Fields("Badge").Value) = False Then
                N_Badge = Ts.Fields("Badge").Value
            End If
            If IsNt(Ts.Fields("IdGruppo").Value) = False Then
                C_IdGruppoOrigine = Ts.Fields("IdGruppo").Value
            End If
            DcProgetto.Focus()
            ' Withdrawals go to AvereOrigine and deposits to DareOrigine, with null read as 0. For
            ' example, 1234.5 is formatted with two decimals as 1234.50, plus locale grouping.
            If IsNt(Ts.Fields("importoprelievi").Value) = True Then ImportoStorno = 0 Else ImportoStorno = Ts.Fields("importoprelievi").Value
            AvereOrigine = FormatNumber(ImportoStorno, 2)
            If IsNt(Ts.Fields("importodepositi").Value) = True Then ImportoStorno = 0 Else ImportoStorno = Ts.Fields("importodepositi").Value
            DareOrigine = FormatNumber(ImportoStorno, 2)
        End If
        Finally
            ' The Finally block closes the recordset even if a field read throws. Open sits
            ' outside the Try, so a failed Open never reaches this Close.
            Ts.Close()
        End Try

    End Sub
End Class
