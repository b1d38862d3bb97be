' Part of the logon form: it reads the local site id from the Sede table and upgrades the
' DatiAzienda table by adding nullable columns. Both procedures work through the shared ADO
' connection cn and the string variables TblInput and sql. The schema update runs every ALTER as
' its own statement, so a column that already exists does not stop the others from being added.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.io
Imports Microsoft
Imports System.Security.Cryptography
Imports InstallaDataBaseSyvabex.ModuliUniversali
Partial Friend Class NpwLogon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns idsede from the first row of Sede, or "0" when the table is empty; On Error GoTo 0
    ''' leaves any open or read error to the caller.
    ''' </summary>
    Public Function Id_SedeLocale() As String
        On Error GoTo 0
        Dim Tabella As ADODB.Recordset
        Dim Id As String

        TblInput = "Select * from Sede"

        Tabella = New ADODB.Recordset
        Tabella.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' EOF right after Open means the table has no rows, so the empty branch falls through to
        ' the default.
        If Tabella.EOF = True Then

        Else

            Tabella.MoveFirst()
            Id_SedeLocale = Tabella.Fields("idsede").Value

            Tabella.Close()
            ' The recordset is closed before the early exit, so it is released on both paths.
            Exit Function
        End If
        Tabella.Close()

        ' Id is a String, so the number 0 is stored as "0", and an empty Sede table yields "0".
        Id = 0

        Id_SedeLocale = Id

    End Function
    Private Sub Importa_dati()
        On Error Resume Next

    End Sub
    Private Sub AggiornaDatiAzienda()

        ' Resume Next lets each ALTER fail on its own, for example when the column already exists
        ' from an earlier run, so the procedure can be repeated on a database that is already
        ' upgraded.
        On Error Resume Next

        'inserisco in datiazienda i nuovi campi

        sql = " alter  TABLE DatiAzienda add"
        ' Every column is added as NULL, so existing rows need no default value and the ALTER also
        ' succeeds on a filled table.
        sql = sql & " Prov nvarchar(2) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " CAP nvarchar(5) NULL"
        cn.Execute(sql)


        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " DataCons smalldatetime NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IdStato int NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IdPagamento int NULL"
        cn.Execute(sql)


        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " idrigaincasso int NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Codicefiscale nvarchar(16) NULL"
        cn.Execute(sql)


        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " PartitaIva nvarchar(13) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " ABI float NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " CAB float NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " CCORRENTE nvarchar(20) NULL"
        cn.Execute(sql)


        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " cin varchar(5) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Iban varchar(50) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Bic varchar(12) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Banca varchar(100) NULL"
        cn.Execute(sql)


        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Intestatario varchar(50) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IdTipoAzienda int NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " ModuloFattura bit NULL"
        cn.Execute(sql)


        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " TelefonoUfficio nvarchar(30) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " NumeroFax nvarchar(30) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IndirizzoPostaElettronica nvarchar(255) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " SITO nvarchar(255) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Nome1 nvarchar(255) NULL"
        cn.Execute(sql)

    End Sub

    Private Sub AzzeraPosizUnivoca()

    End Sub

End Class
