' Builds the highlighted group header rows of a budget sheet written through Excel automation,
' using module-level state that the procedures share. Azzera clears that state before an export.
' Each header routine takes a prefix of the current rrcd30 ContoReport, with its length taken from
' arrayLivelli. It looks up the category name in conti through rrcd2 and writes the row at counter
' z. It then moves the start rows of its own level and of the deeper levels to the row just below
' it.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Data
Imports ADODB
Imports ClosedXML.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Partial Module Per_ExcelBudget_Selezione1


    ''' <summary>
    ''' Clears every shared counter, key string and row array. The loops clear indexes 0 through 20
    ''' and 0 through 100 inclusive, so those arrays need at least those upper bounds.
    ''' </summary>
    Private Sub Azzera()


        txtFile = ""
        Colonne1 = 0
        Riga_InizioA = 0
        Riga_InizioB = 0
        Riga_InizioC = 0
        memoria_a = ""
        memoria_b = ""
        memoria_c = ""
        ContaLivelli = 0
        LivelloN = 0
        Residuo = 0
        i = 0
        ii = 0
        iii = 0
        ff = 0
        numero = ""
        arrayLivelli(3) = 0
        arrayColonne(20) = 0
        arrayRigheA(100) = 0
        arrayRigheB(100) = 0

        rrD = 0
        Do
            arrayColonne(rrD) = 0
            rrD = rrD + 1
        Loop While rrD <= 20

        rrD = 0
        Do
            arrayRighe(rrD) = 0
            arrayRigheA(rrD) = 0
            arrayRigheB(rrD) = 0
            arrayRigheC(rrD) = 0
            arrayRigheD(rrD) = 0
            rrD = rrD + 1
        Loop While rrD <= 100
        rrD = 0
        rr = 0
        rrB = 0

        z = 0
        N = 0
        ColBudget = 0


        Rig = 0
        Col = 0

        f = 0
        titolobreve = ""
        Passi = 0
        Passo_attuale = 0
    End Sub

    Private Sub Intestazione_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        Dim memoria_a As String

        ' Moves down two rows, leaving a blank row above each level-1 header. z still moves when
        ' the recordset is exhausted and the routine returns early.
        z = z + 1

        z = z + 1

        If rrcd30.EOF Then
            Exit Sub
        End If

        ' The level-1 key is the leading arrayLivelli(1) characters, e.g. "0102030" with a length
        ' of 2 gives "01".
        memoria_a = Mid$(rrcd30("ContoReport").Value, 1, arrayLivelli(1))


        TblInput2 = " select category,idchiave, NomeConto from conti"
        TblInput2 = TblInput2 + " where "
        ' Doubling single quotes keeps the prefix inside the SQL literal. LIKE matches every
        ' category starting with it, and ordering by idchiave makes the lowest key the row that is
        ' read.
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_a, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto

        TblInput2 = TblInput2 + " order by idchiave "

        ' Opens with ADODB static cursor and optimistic locking. rrcd2 is closed below so the next
        ' header can reopen it.
        rrcd2.Open(TblInput2, cn, 3, 3)

        ' Width is every recordset field plus one per interim, e.g. 10 fields and 2 interims give
        ' 12 columns.
        ff = rrcd30.Fields.Count + N_Interim

        For N = 1 To ff

            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .Name = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With

        Next N

        'Passaggio della categoria su Excel
        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_a
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_a
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd30.Fields("nomeconto").Value

        End If
        rrcd2.Close()

        ' All four level ranges restart below this header. Clearing memoria_b and memoria_c drops
        ' the previous lower-level keys.
        Riga_InizioA = z + 1
        Riga_InizioB = z + 1
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1
        VeroC = False
        memoria_b = ""
        memoria_c = ""

    End Sub
    Private Sub Intestazione_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        ' Advances only one row and reads rrcd30 without an EOF check, so a current record is
        ' required.
        z = z + 1

        memoria_b = Mid$(rrcd30("ContoReport").Value, 1, arrayLivelli(2))

        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 = TblInput2 + " where "
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_b, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto

        TblInput2 = TblInput2 + " order by idchiave "

        rrcd2.Open(TblInput2, cn, 3, 3)

        ' Width depends on interims alone, e.g. 2 interims give 2*3+8 = 14 columns.
        ff = N_Interim * 3 + 8
        For N = 1 To ff

            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .Name = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With

        Next N

        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_b
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_b
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd30.Fields("nomeconto").Value

        End If
        rrcd2.Close()


        ' Riga_InizioA is left alone, so level-2 ranges nest inside the current level-1 block.
        Riga_InizioB = z + 1
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1

    End Sub
End Module
