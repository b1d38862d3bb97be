' Prepares the transfers form when it loads. It takes the current site, administrative site and
' project from global identifiers, clears the radio buttons, and fills the site, project and
' currency combos from values that occur in partitadoppia. It then shows the preselected entries
' and sets a default start date. Next it syncs Transfershq transaction numbers with
' partitadoppiaCollegate, then resizes and focuses the grid. Repeated On Error Resume Next keeps a
' failing step from stopping the later ones.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form

    Private Sub Movimenti_mastri_trasf_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormMovimenti_mastri_trasf()
        C_SedeAmm = 0

        C_Sede = 0
        C_Valuta = 0

        ' The zero defaults are replaced only when IsNt rejects the global value; a project id
        ' also sets Ripeti.
        If Not IsNt(Id_SedeAmm) Then C_SedeAmm = Id_SedeAmm
        If Not IsNt(Id_SedeCompetenza) Then C_Sede = Id_SedeCompetenza
        If Not IsNt(Id_Progetto) Then
            C_Progetto = Id_Progetto
            Ripeti = True
        End If

        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False

        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton5.Checked = False

        RadioButton6.Checked = False
        RadioButton7.Checked = False
        RadioButton8.Checked = False

        On Error Resume Next


        ' Joining partitadoppia and grouping by site lists only sites with at least one entry,
        ' once each.
        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT idsedecompetenza as idsede,città  From elencosedi inner join partitadoppia on partitadoppia.idsedecompetenza=elencosedi.idsede group by idsedecompetenza ,città ORDER BY città", "Città", "idsede")
        On Error Resume Next
        sql = "SELECT idsedeamm as idsede,città  From elencosedi inner join partitadoppia on partitadoppia.idsedeamm=elencosedi.idsede group by idsedeamm ,città ORDER BY città"
        CaricaValoriControlli.CaricaCB(DataSedeAmm, sql, "Città", "idsede")
        On Error Resume Next
        Close_rrcd()
        ' The EXISTS subquery keeps only projects referenced by
        ' PartitaDoppia.IDPROGETTORENDICONTO.
        sql = "SELECT TitoloBreve,ID, idsede  From progetti"
        sql = sql & vbCrLf & " WHERE EXISTS "
        sql = sql & vbCrLf & " ( SELECT IDPROGETTORENDICONTO FROM PartitaDoppia AS P"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.IDPROGETTORENDICONTO = PROGETTI.ID "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " ORDER BY TitoloBreve"
        CaricaValoriControlli.CaricaCB(DataCombo1, sql, "Titolobreve", "id")

        On Error Resume Next

        ' The left join keeps currency ids that lack a valute row; those appear with a null
        ' Descrizione.
        TblInput = " SELECT  partitadoppia.IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " FROM partitadoppia left JOIN"
        TblInput = TblInput & " valute ON valute.Id = partitadoppia.IdValuta"
        TblInput = TblInput & " GROUP BY partitadoppia.IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " valute.Descrizione"
        CaricaValoriControlli.CaricaCB(DCValute, TblInput, "Descrizione", "IdValuta")

        On Error Resume Next
        ' The visible texts are looked up from the ids set above, so the combos open on the
        ' preselected project and sites.
        DataCombo1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)

        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DataSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        On Error Resume Next
        Spuntati = False
        ' Only an empty start date takes the exercise date, so a value already present is kept.
        If IsNt(DataInizio.Text) Then
            DataInizio.Text = F_DataEsercizio()


        End If
        ' Each Transfershq row takes NumeroTransazione1 from the linked row whose form is either
        ' transfer form and whose site and number match. AND binds tighter than OR, so the two
        ' bracketed groups are alternatives. The NOT ... IS NULL filter leaves rows without a link
        ' unchanged rather than nulling them.
        sql = " UPDATE   Transfershq SET NumeroTransazione = "
        sql = sql & vbCrLf & "  (SELECT NumeroTransazione1"
        sql = sql & vbCrLf & "        FROM    partitadoppiaCollegate"
        sql = sql & vbCrLf & "        WHERE(Form = 'TransferhqLocoIncassoDonor') AND (IDSede = Transfershq.IdSede1) AND (NumeroTransazione = Transfershq.NumeroTransazione) OR"
        sql = sql & vbCrLf & "  (Form = 'TransferhqIncassoDonor') AND (IDSede = Transfershq.IdSede1) AND (NumeroTransazione = Transfershq.NumeroTransazione)) "
        sql = sql & vbCrLf & " WHERE   NOT"
        sql = sql & vbCrLf & "        (SELECT NumeroTransazione1"
        sql = sql & vbCrLf & "        FROM    partitadoppiaCollegate"
        sql = sql & vbCrLf & "        WHERE(Form = 'TransferhqLocoIncassoDonor') AND (IDSede = Transfershq.IdSede1) AND (NumeroTransazione = Transfershq.NumeroTransazione) OR"
        sql = sql & vbCrLf & "  (Form = 'TransferhqIncassoDonor') AND (IDSede = Transfershq.IdSede1) AND (NumeroTransazione = Transfershq.NumeroTransazione))  IS NULL"

        cn.Execute(sql)

        On Error Resume Next
        Ridimensiona()
        ' When IsNt holds for both project and site, the handler exits before focusing the grid
        ' and resetting the cursor.
        If IsNt(C_Progetto) And IsNt(C_Sede) Then Exit Sub
        DataGrid1.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


End Class
