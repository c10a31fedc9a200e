''' <summary>
''' Builds a salary statistics grid with one row per selected shop. Each shop row holds its sales
''' and its salary cost over the selected whole months, where salary cost is each seller's daily
''' wage times their worked days. It also holds the ratio of salaries to sales. A last row with id 0
''' gives the same figures for the head office, built from monthly head-office figures and staff
''' stays. FillGrid stores each row's staff breakdown in magSalaireInfo, keyed by that row's id, and
''' ZoomGrid reads it back to open the detail dialog, so FillGrid must run before any row can be
''' zoomed.
''' </summary>
Public Class frmStatSalaire
    Inherits Syvoza.slBaseGrid.frmBaseRech

    ''' <summary>
    ''' Each value is a grid column index and follows the order of myColList; lastCol equals the
    ''' number of columns.
    ''' </summary>
    Private Enum colDef
        idMag = 0
        nomMag = 1
        CA = 2
        Salaires = 3
        Ratio = 4
        nbrJours = 5
        lastCol = 6
    End Enum

    ''' <summary>
    ''' One staff line shown in the detail dialog; a null salaireJ means the person's days are
    ''' counted but add nothing to the salary total.
    ''' </summary>
    Public Class cVendeurSalaire
        Public prenom As String
        Public nom As String
        Public nbrJours As Integer
        Public salaireJ As Nullable(Of Decimal)

    End Class

    ''' <summary>
    ''' The entries must stay in the same order as colDef, since cells are written by colDef index.
    ''' </summary>
    Private myColList As New List(Of Syvoza.slCommun.cGridColDesc) From
                {
                    New Syvoza.slCommun.cGridColDesc("idMag", Syvoza.slCommun.cGridColDesc.gridColType.tInteger, 1),
                    New Syvoza.slCommun.cGridColDesc("Magasin", Syvoza.slCommun.cGridColDesc.gridColType.tText),
                    New Syvoza.slCommun.cGridColDesc("C.A.", Syvoza.slCommun.cGridColDesc.gridColType.tDecimal, 2),
                    New Syvoza.slCommun.cGridColDesc("Salaire", Syvoza.slCommun.cGridColDesc.gridColType.tDecimal, 2),
                    New Syvoza.slCommun.cGridColDesc("Ratio", Syvoza.slCommun.cGridColDesc.gridColType.tDouble),
                    New Syvoza.slCommun.cGridColDesc("Nbr. jours", Syvoza.slCommun.cGridColDesc.gridColType.tInteger)
                }

    ''' <summary>
    ''' Staff breakdown per grid row, keyed by shop id, with 0 for the head office; selected shop
    ''' ids must be distinct and nonzero because Dictionary.Add throws on a repeated key.
    ''' </summary>
    Private magSalaireInfo As Dictionary(Of Integer, List(Of cVendeurSalaire)) = New Dictionary(Of Integer, List(Of cVendeurSalaire))

    Public Sub New()
        Me.InitializeComponent()
        szDialog.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.Grid
        MyBase.ColList = myColList

        AddAverageCol(colDef.Ratio, colDef.Salaires, colDef.CA)
        frozenCols = 1

        ' Only months can be picked; FillGrid also widens the range to the first and last day of
        ' the chosen months.
        ucDates.SetMonthSelector()
        RequiredAccess = Syvoza.slBase.UserAccess.Admin
        Me.SetIcon(My.Resources.statsalaire_16)
    End Sub

    Protected Overrides Function FillGrid() As Integer
        Dim r As C1.Win.C1FlexGrid.Row
        Dim salaireVendeurs As List(Of cVendeurSalaire)

        Dim idMag As Integer
        Dim nbrJours As Integer
        Dim salaire As Double
        ' Empties the previous search's lists before rebuilding, so a zoom never shows stale
        ' staff.
        For Each k In magSalaireInfo.Keys
            magSalaireInfo(k).Clear()
        Next
        magSalaireInfo.Clear()

        Me.BeginDatabaseSearch()
        Using selraFen As New selraFenDataClassesDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)

            ' Queries use < dFin.AddDays(1) so the whole last day counts even when stored dates
            ' carry a time; March alone gives Mar 1 up to but not including Apr 1.
            Dim dFin As Date = Syvoza.slTools.cTools.LastDayOfMonth(ucDates.EndDate)
            Dim dDebut As Date = Syvoza.slTools.cTools.FirstDayOfMonth(ucDates.StartDate)
            Dim qCA = From s In selraFen.StatMags Where s.date >= dDebut And s.date < dFin.AddDays(1) Group s By magId = s.idmag Into ca = Sum(s.totVente)

            ' Groups the seller stats by shop, first name, last name and daily wage; each matching
            ' stats row counts as one worked day.
            Dim qJoursVendeurs = From s In selraFen.StatVendeurs Join v In selraFen.Vendeurs _
                    On s.idVendeur Equals v.id _
                    Where s.date >= dDebut And s.date < dFin.AddDays(1) _
                    Group By magId = s.idMag, v.prenom, v.nom, v.salaireJ Into nbrJour = Count()

            For i As Integer = 0 To Syvoza.slCommun.defs.gMagSelector.SelectedElemList().Count - 1
                idMag = CInt(Syvoza.slCommun.defs.gMagSelector.SelectedElemList()(i)("id"))
                r = fgResult.Rows.Add
                r.Item(colDef.idMag) = idMag
                r.Item(colDef.nomMag) = CStr(Syvoza.slCommun.defs.gMagSelector.SelectedElemList()(i)("raison_sociale"))

                salaireVendeurs = New List(Of cVendeurSalaire)
                salaire = 0.0
                nbrJours = 0
                ' qJoursVendeurs is deferred, so each shop re-runs it with its own shop filter.
                For Each s In (From qq In qJoursVendeurs Where qq.magId = idMag)
                    salaireVendeurs.Add(New cVendeurSalaire With {.nom = s.nom, .prenom = s.prenom, .salaireJ = s.salaireJ, .nbrJours = s.nbrJour})
                    nbrJours += s.nbrJour
                    If s.salaireJ IsNot Nothing Then
                        ' For example, 12 days at a daily wage of 80 adds 960 to the shop's
                        ' salary.
                        salaire += CType(s.nbrJour * s.salaireJ, Double)
                    End If
                Next


                r.Item(colDef.nbrJours) = nbrJours
                r.Item(colDef.Salaires) = salaire

                ' qCA is deferred too, so this re-queries the sales sums for each shop.
                Dim caMag = (From x In qCA Where x.magId = idMag).FirstOrDefault
                ' A shop with no sales row in the range keeps empty sales and ratio cells; sales that
                ' sum to zero leave the ratio empty, as for the head office.
                If caMag IsNot Nothing Then
                    r.Item(colDef.CA) = caMag.ca
                    If caMag.ca <> 0 Then r.Item(colDef.Ratio) = CDbl(r.Item(colDef.Salaires)) / CDbl(r.Item(colDef.CA))
                End If
                magSalaireInfo.Add(idMag, salaireVendeurs)

            Next

            'Debut partie siege

            Dim caSiege As Decimal = 0
            Dim siegeBilan As New Dictionary(Of Date, Integer)

            ' Month rows run from dDebut to the selected end date; siegeBilan maps each month to
            ' its day count, and a repeated month would make Add throw.
            For Each s In (From x In selraFen.ES_CASieges Where x.mois >= dDebut And x.mois <= ucDates.EndDate)
                caSiege += s.ca
                siegeBilan.Add(s.mois, s.nbrJours)
            Next

            salaireVendeurs = New List(Of cVendeurSalaire)
            salaire = 0.0
            nbrJours = 0
            Dim dDebutInterne As Date
            Dim dFinInterne As Date
            Dim bilanNbr As Integer
            For Each s In selraFen.ES_Salaires
                ' Clamps each employee's stay to the selected months, so only months within both
                ' ranges count; a stay starts on the first day of its entry month.
                If s.dateEntree > dDebut Then
                    dDebutInterne = Syvoza.slTools.cTools.FirstDayOfMonth(s.dateEntree)
                Else
                    dDebutInterne = dDebut
                End If
                If s.dateSortie > dFin Then
                    dFinInterne = dFin
                Else
                    dFinInterne = s.dateSortie
                End If
                bilanNbr = 0
                ' Steps one month at a time from the clamped start and adds a month's days when
                ' the stepped date equals a stored month key. For example, Jan 15 to Mar 31 looks
                ' up Jan 1, Feb 1 and Mar 1.
                While dDebutInterne <= dFinInterne
                    If siegeBilan.ContainsKey(dDebutInterne) Then
                        bilanNbr += siegeBilan(dDebutInterne)
                    End If
                    dDebutInterne = dDebutInterne.AddMonths(1)
                End While
                ' Staff whose clamped stay matches no stored month are left out of both the list
                ' and the totals.
                If bilanNbr <> 0 Then
                    salaireVendeurs.Add(New cVendeurSalaire With {.nom = s.nom, .prenom = s.prenom, .salaireJ = s.salaireJ, .nbrJours = bilanNbr})
                    nbrJours += bilanNbr
                    salaire += CType((bilanNbr) * s.salaireJ, Double)
                End If
            Next

            ' Key 0 matches the id written to the head-office row, so ZoomGrid finds this list.
            magSalaireInfo.Add(0, salaireVendeurs)

            ' The head-office row is always added last, after all selected shops.
            r = fgResult.Rows.Add
            r.Item(colDef.idMag) = 0
            r.Item(colDef.nomMag) = "Siège"
            r.Item(colDef.CA) = caSiege
            r.Item(colDef.nbrJours) = nbrJours
            r.Item(colDef.Salaires) = salaire
            If caSiege <> 0 Then
                r.Item(colDef.Ratio) = salaire / CDbl(caSiege)
            End If

        End Using
        EndDatabaseSearch()
        Return fgResult.Rows.Count - 1
    End Function

    ''' <summary>
    ''' Uses the row's id cell as the dictionary key, so zooming the head-office row opens its staff
    ''' list under key 0.
    ''' </summary>
    Protected Overrides Sub ZoomGrid(gridRow As C1.Win.C1FlexGrid.Row)
        Using f As New frmStatSalaireDetail
            f.ShowDialog(CStr(gridRow(colDef.nomMag)), magSalaireInfo(CInt(gridRow(colDef.idMag))))
        End Using
    End Sub

    Protected Overrides Sub PrepareHeaders()
        headerTable = cp.PrepareHeaderTable
        ' The report header shows the selected date range as picked, not the widened whole-month
        ' range.
        headerTable.Cells(0, 0).Text = "Plage de date: " & ucDates.StartDateStr & " au " & ucDates.EndDateStr
    End Sub
End Class
