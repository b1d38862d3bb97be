' Writes a bold, shaded subtotal row onto the Excel sheet held in MyXl, just below the last
' printed detail row. The procedure reads and updates module-level state shared with the
' row-printing code: the row cursor z, the saved row lists arrayRigheB and arrayRigheA with their
' counters, and the start row Riga_InizioB. It builds one relative formula and writes it into
' every amount column, so each column totals itself.
Imports DbArezzoDB2
Imports System.Data.OleDb
Imports System.Math
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Management

Partial Module Per_ExcelBudget_Selezione1

    Private Sub Totali_FipB(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        VeroC = False
        'z contiene la riga su cui scrivere il totale 
        'cioè la riga successiva a quella dell'ultimo mastrino stampato
        z = z + 1  'z contiene la riga su cui scrivere il totale   

        ' When a first saved row exists, the total points straight at that row; otherwise it sums
        ' every row from Riga_InizioB down to the row above. For example, z=20 and
        ' arrayRigheB(0)=12 give ff=8 and =(R[-8]C).
        If Not IsNt(arrayRigheB(0)) Then
            ff = z - arrayRigheB(0)
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheB(0) = 0
        Else
            ff = z - Riga_InizioB
            Stringa = "=sum(R[-" & ff & "]C:R[-1]C)"
        End If

        ' Each further saved row below index rrB is appended as a +(R[-n]C) term and then cleared,
        ' so a saved row 15 with z=20 adds +(R[-5]C).
        If rrB > 0 Then
            For i = 1 To rrB - 1
                If Not IsNt(z - arrayRigheB(i)) Then
                    ff = z - arrayRigheB(i)
                    arrayRigheB(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next
        End If

        ' Records this total's row in arrayRigheA so a higher-level total can reference it; the
        ' counter stops advancing at 100, so later totals reuse that slot.
        arrayRigheA(rrA) = z
        If rrA < 100 Then rrA = rrA + 1
        ' Resets the lower-level counters so the next group starts with empty row lists.
        rrB = 0
        rrc = 0
        rrD = 0
        '*******************************************************
        ' Stampo Il Totale
        '*******************************************************

        MyXl.Application.Cells(z, 1).Value = memoria_b
        MyXl.Application.Cells(z, 1).Font.Bold = True
        MyXl.Application.Cells(z, 1).Font.Bold = True
        MyXl.Application.Cells(z, 1).Interior.ColorIndex = 33

        MyXl.Application.Cells(z, 2).Font.Bold = True
        MyXl.Application.Cells(z, 2).Interior.ColorIndex = 33

        MyXl.Application.Cells(z, 3).Font.Bold = True
        MyXl.Application.Cells(z, 3).Interior.ColorIndex = 33

        'Col è la colonna della prima data e f è la colonna di partenza per le revisioni
        Col = Colonne1
        ' The formula uses C with no column offset, so the same string placed in each column adds
        ' up that column's own values.
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' The two extra columns are written only in this case, shifting every later column right
        ' by two.
        If Not IsNt(N_revisione) Then
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 33
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 33
        End If

        f = Col
        ' Writes two columns per interim period; with N_Interim of 0 the loop is skipped. f
        ' advances once per period.
        For N = 0 To CShort(N_Interim - 1)
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 33
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 33
        Next

        '************************************************************************
        ' Revisioni
        '************************************************************************
        Col = Col + 1
        ' The last two columns receive the total in every case, after any interim pairs.
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 33
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Interior.ColorIndex = 33

    End Sub

End Module
