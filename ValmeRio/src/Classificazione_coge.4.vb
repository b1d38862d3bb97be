' Builds and refreshes working tables for the chart of accounts and the budget.
' Aggiorna_piano_dei_conti makes a per-machine copy of the Conti rows for project 10000001 and
' then hands it to Aggiorna and Aggiorna_idAreaBilaOng for further updates. Execute_Budget_Create
' derives a budget table name from the same project id through F_TabBudget. It creates that table
' only when TrovaTabella does not find it. The copy step relies on the shared sql, cn and
' ApriDbSede.NomePc members.
Partial Friend Class Classificazione_coge
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_piano_dei_conti()
        ' The table name ends with the machine name, so each PC works on its own copy. The columns
        ' mirror those read from Conti, plus an identity key.
        sql = "CREATE TABLE [tempConti" & ApriDbSede.NomePc & "] ("
        sql = sql & vbCrLf & " [IdConto] int NULL,"
        sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IDTipoConto] int NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IdGruppoCoge] int NULL,"
        sql = sql & vbCrLf & " [IdChiave] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [Number] nvarchar (20) NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        ' IdAutoNumber is filled by the server, which is why the INSERT below leaves it out.
        sql = sql & vbCrLf & " [IdAutoNumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IdMastro] int NULL,"
        sql = sql & vbCrLf & " [idGruppi] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [idgruppocogeold] int NULL"
        sql = sql & vbCrLf & " ,[FirstBudget] numeric(19, 2) NULL"
        sql = sql & vbCrLf & " ,[Revisions] numeric(19, 2) NULL"
        sql = sql & vbCrLf & " ,[IdAreaBil] [int] NULL "
        sql = sql & vbCrLf & " ,[IdQuadro] [int] NULL "
        sql = sql & vbCrLf & " ,[IdAreaEts] [numeric](3, 1) NULL "
        sql = sql & vbCrLf & " ,[IdGruppiEts] [nvarchar](25) NULL "
        sql = sql & vbCrLf & " ,[IDBilETS] [int] NULL "
        sql = sql & vbCrLf & " ,[IdSedeLocale] int NULL"
        sql = sql & vbCrLf & " )"

        ' From here on every error is skipped. When the table already exists from an earlier run,
        ' CREATE TABLE fails silently and the DELETE still empties it for reuse.
        On Error Resume Next
        EseguiSqlComm(sql)

        EseguiSqlComm("Delete  From tempConti" & ApriDbSede.NomePc)

        sql = " INSERT INTO tempConti" & ApriDbSede.NomePc
        sql = sql & vbCrLf & "(  idsede"
        sql = sql & vbCrLf & ",  idconto"
        sql = sql & vbCrLf & ",  numeroconto"
        sql = sql & vbCrLf & ",  nomeconto"
        sql = sql & vbCrLf & ",  IdTipoConto"
        sql = sql & vbCrLf & ",  ContoReport"
        sql = sql & vbCrLf & ",  Idmastro"
        sql = sql & vbCrLf & ",  idprogetto"
        sql = sql & vbCrLf & ",  IdGruppoCoge"
        sql = sql & vbCrLf & ",  idchiave"
        sql = sql & vbCrLf & ",  category"
        sql = sql & vbCrLf & ",  number"
        sql = sql & vbCrLf & ",  IdGruppi"
        sql = sql & vbCrLf & ",  descrizione"
        sql = sql & vbCrLf & ",  FirstBudget"
        sql = sql & vbCrLf & ",  Revisions"
        sql = sql & vbCrLf & " , IdAreaBil "
        sql = sql & vbCrLf & " , IdQuadro "
        sql = sql & vbCrLf & " , IdAreaEts "
        sql = sql & vbCrLf & " , IdGruppiEts "
        sql = sql & vbCrLf & "       ,  IdSedeLocale)"
        sql = sql & vbCrLf & " Select "
        ' Id_SedeGlobale is pasted in as a literal, so every copied row gets that site id in
        ' idsede, whatever Conti holds.
        sql = sql & vbCrLf & Id_SedeGlobale
        sql = sql & vbCrLf & ", idconto"
        sql = sql & vbCrLf & ", numeroconto"
        sql = sql & vbCrLf & ", nomeconto"
        sql = sql & vbCrLf & ", IdTipoConto"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", Idmastro"
        sql = sql & vbCrLf & ", idprogetto"
        sql = sql & vbCrLf & ", IdGruppoCoge"
        sql = sql & vbCrLf & ", idchiave"
        sql = sql & vbCrLf & ", category"
        sql = sql & vbCrLf & ", number"
        sql = sql & vbCrLf & ", IdGruppi"
        sql = sql & vbCrLf & ", descrizione"
        sql = sql & vbCrLf & ", FirstBudget"
        sql = sql & vbCrLf & ", Revisions"
        sql = sql & vbCrLf & " , IdAreaBil "
        sql = sql & vbCrLf & " , IdQuadro "
        sql = sql & vbCrLf & " , IdAreaEts "
        sql = sql & vbCrLf & " , IdGruppiEts "
        sql = sql & vbCrLf & "       ,  IdSedeLocale"
        sql = sql & vbCrLf & " from Conti where idprogetto = 10000001"

        cn.Execute(sql)
        ' Null numbers become 0 so the later update steps never see a null number.
        sql = " UPDATE tempConti" & ApriDbSede.NomePc & " SET  number=0  where number is null"
        cn.Execute(sql)
        ' Both calls run only after the copy and the clean-up, so they work on the refreshed rows.
        Call Aggiorna()
        Call Aggiorna_idAreaBilaOng()

        Exit Sub
        Resume Next
    End Sub


    Public Sub Execute_Budget_Create()

        Dim Data_Temp As String
        Dim esiste As Boolean
        ' Both variables hold the same name. Tbloutput1 keeps it in a member for other code, while
        ' Data_Temp is used for the existence check.
        Tbloutput1 = F_TabBudget(10000001)
        Data_Temp = F_TabBudget(10000001)
        esiste = TrovaTabella(Data_Temp)

        ' The method leaves early when the table exists, so CreaTabellaBudget runs at most once
        ' per table name.
        If esiste = True Then
            Exit Sub
        End If
        CreaTabellaBudget(Tbloutput1)

    End Sub

End Class
