' Writes a share of the source row in rrcd0 into partitadoppia as a pair of new rows through the
' recordset rrcd4, with every amount scaled by the percentage RappRip. The first row swaps the
' source's deposit and withdrawal columns and books them on C_contoTransitorio. The second row
' keeps the source's direction and account, under sede C_sedeAmmOrigine. Both rows carry the same
' number iii and are saved in one transaction on cn, which is committed only when neither Update
' raises an error.
Partial Class M_Ripartisci
    Inherits System.Windows.Forms.Form
    Private Sub MemorizzaSede()
        '** I prelievi vengono suddivisi sia per progetto sia per sede.
        '** Le righe Dare verranno generate per il conto standard (CoStandard) (prelievi) (contotransitorio)
        '** Le righe Avere per il progetto della sede amministrativa.
        On Error Resume Next
        ' When IsNt holds for the source euro deposit, nothing is written and control jumps
        ' straight to closing and the progress updates.
        If IsNt(rrcd0!eurodepositi) Then GoTo legSave
        ' The loop calls AggiornaProgressivoPrimaNotaserie again for as long as IsNt holds for
        ' iii. The resulting iii becomes numerotransazione on both rows.
        iii = 0
LegNr:
        AggiornaProgressivoPrimaNotaserie(iii)
        If IsNt(iii) Then GoTo LegNr
        ' The recordset is opened only so that new rows can be added to it.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        cn.BeginTrans()
        Dim okPair As Boolean = True
        ' With legErr ending in Resume Next, a failing field assignment is skipped and the next
        ' statement runs.
        On Error GoTo legErr
        rrcd4.AddNew()
        rrcd4!dataTransazione = rrcd0!dataTransazione
        rrcd4!Description = rrcd0!Description
        rrcd4!idContatto = 0
        ' The mirrored counter-entry is scaled and rounded to 2 decimals. For example, source
        ' europrelievi 200 with RappRip 25 gives eurodepositi 50.00.
        rrcd4!importodepositi = Math.Round(rrcd0!importoprelievi * RappRip / 100, 2)
        rrcd4!importoprelievi = Math.Round(rrcd0!importodepositi * RappRip / 100, 2)
        rrcd4!eurodepositi = Math.Round(rrcd0!europrelievi * RappRip / 100, 2)
        rrcd4!europrelievi = Math.Round(rrcd0!eurodepositi * RappRip / 100, 2)
        ' A negative amount moves to the opposite column as a positive value. For example,
        ' europrelievi -30 becomes eurodepositi 30 and europrelievi 0.
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        rrcd4!idsedeamm = rrcd0!idsedeamm
        rrcd4!idconto = C_contoTransitorio
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = rrcd0!IdValuta
        rrcd4!DataReport = rrcd0!DataReport
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!numerotransazione = iii
        rrcd4!Ref_Nr = Nrmov.Text & " " & Ref_Nr.Text
        rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
        rrcd4!idsedecompetenza = rrcd0!idsedecompetenza
        ' From here on, errors are ignored instead of going to legErr.
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' When IdValuta equals 1001, the currency columns are overwritten with the euro amounts.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        ' Err is cleared just before Update, so the check below sees only an error raised by the
        ' save itself.
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then okPair = False
        rrcd4.AddNew()
        rrcd4!idsedeamm = C_sedeAmmOrigine
        rrcd4!dataTransazione = rrcd0!dataTransazione
        rrcd4!Description = rrcd0!Description
        rrcd4!idContatto = 0
        rrcd4!idprogettoadmin = rrcd0!idprogettoadmin
        ' Unlike the first row, these amounts keep the source's direction.
        rrcd4!importodepositi = Math.Round(rrcd0!importodepositi * RappRip / 100, 2)
        rrcd4!importoprelievi = Math.Round(rrcd0!importoprelievi * RappRip / 100, 2)
        rrcd4!eurodepositi = Math.Round(rrcd0!eurodepositi * RappRip / 100, 2)
        rrcd4!europrelievi = Math.Round(rrcd0!europrelievi * RappRip / 100, 2)
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        rrcd4!idconto = rrcd0!idconto
        ' The group is copied from the source when either payslip check is true. Otherwise it is
        ' derived from the account.
        If Controlla_Buste_Paga() Then
            rrcd4!IdGruppo = rrcd0!IdGruppo
        Else
            If IsBustaPaga Then
                rrcd4!IdGruppo = rrcd0!IdGruppo
            Else
                rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            End If
        End If
        rrcd4!IdValuta = rrcd0!IdValuta
        rrcd4!DataReport = rrcd0!DataReport
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
        rrcd4!idsedecompetenza = rrcd0!idsedecompetenza
        rrcd4!numerotransazione = iii
        On Error Resume Next
        ' Badge is copied only for accounts that F_UsaBadge accepts.
        If F_UsaBadge(rrcd4!idconto) Then rrcd4!Badge = rrcd0!Badge
        rrcd4!Ref_Nr = Nrmov.Text & " " & Ref_Nr.Text
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then okPair = False
        If okPair Then
            cn.CommitTrans()
        Else
            ' The pending row is discarded before the rollback, so neither row of the pair
            ' persists.
            rrcd4.CancelUpdate()
            cn.RollbackTrans()
            MsgBox(S_InfoNonSalvo)
        End If
' This runs after a commit, after a rollback and on the early skip.
legSave:
        rrcd4.Close()
        P_AggiornaLoco(iii, Id_SedeGlobale)
        P_AggiornaNrPr(iii, Id_SedeGlobale)
        Exit Sub
legErr:
        Resume Next
    End Sub
End Class
