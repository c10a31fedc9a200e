' Acts as a module entry point: it registers ribbon menu entries, lists the spreadsheet templates
' shipped with the module, and provides one Shared sub per command. A shared configuration object
' is read from an XML file beside the executable and written back to it. InitModule must run
' first, because Analyse and PoidsAccess read that object and otherwise see its defaults. PAM
' loads stock by model and colour for the chosen stores and asks the user to settle a single
' average purchase price wherever the stores disagree.
Imports Syvoza.slConnect
Imports Syvoza.slBase.extDefs
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports System.Xml.Serialization
Imports Syvoza.slBase

Public Class frmDetail
    ''' <summary>
    ''' Replaced wholesale by LoadConfig; Analyse updates and saves it, and PoidsAccess reads its
    ''' accessories criterion.
    ''' </summary>
    Private Shared cfg As New cCysaZoConfig
    ''' <summary>
    ''' Store ids picked in PAM, cleared and refilled on each run; the queries read it through
    ''' Contains, so they see the current selection when enumerated.
    ''' </summary>
    Private Shared chaineMagList As New List(Of Integer)
    ''' <summary>
    ''' Lives in the application startup folder; LoadConfig and SaveConfig both use this path.
    ''' </summary>
    Private Shared configFile As String = Application.StartupPath & "\SelraFen.config.xml"

    Public Shared Sub InitModule()
        LoadConfig()
    End Sub

    ''' <summary>
    ''' The fourth argument of most entries matches the name of a Shared sub in this class, for
    ''' example "StockDetail" or "PAM".
    ''' </summary>
    Public Shared Sub AddMenuItems(ByVal buttons As System.Collections.Generic.List(Of cMenuDest))
        buttons.Add(New cMenuDest("rbTabStocks", "rbGrpStockConsult", "cmd_StockConsultDetail", "StockDetail", My.Resources.StockDetail_32, "Consultation détaillée des stocks."))
        ' Built separately so its tabImage can be set before it is added.
        Dim mnuEntretien As New cMenuDest("Drasario", "Analyse", "Produits d'entretien", "Entretient", My.Resources.Options_32, "Saisie de la liste des codes des produits d'entretien")
        mnuEntretien.tabImage = My.Resources.DrasarioLogo
        buttons.Add(mnuEntretien)

        buttons.Add(New cMenuDest("Drasario", "Analyse", "Analyse", "Analyse", My.Resources.Operations_32, "Lancement de l'analyse (Excel)"))
        buttons.Add(New cMenuDest("Drasario", "Analyse", "Hit parade", "HitParade", My.Resources.Operations_32, "Génération du hit parade (Excel)"))
        buttons.Add(New cMenuDest("Drasario", "Analyse", "Poids accessoires", "PoidsAccess", My.Resources.Operations_32, "Génération du poids des accessoires (Excel)"))

        buttons.Add(New cMenuDest("Drasario", "Salaires", "Salaires", "Salaires", My.Resources.salaires_32, "Gestion des salaires"))
        buttons.Add(New cMenuDest("Drasario", "Salaires", "Masse salariale", "ShowSalaires", My.Resources.statsalaire_32, "Affichage de la masse salariale"))

        buttons.Add(New cMenuDest("Drasario", "Import Bons", "Rétrocession", "Retrocession", My.Resources.salaires_32, "Création de bons de rétrocession"))
        buttons.Add(New cMenuDest("Drasario", "Import Bons", "Client", "Client", My.Resources.salaires_32, "Création de bons clients"))

        buttons.Add(New cMenuDest("Drasario", "Options", "Mise à jour", "UpdateExtModule", My.Resources.update_32, "Mise à jour du module"))
        buttons.Add(New cMenuDest("Drasario", "Options"))
        buttons.Add(New cMenuDest("Drasario", "Options", "Vérification PAM", "PAM", My.Resources.StockDetail_32, "Vérification de la cohérence des PAM"))
    End Sub

    ''' <summary>
    ''' Each template keeps the same name at source and destination.
    ''' </summary>
    Public Shared Sub AddModuleAssociatedFiles(ByRef associatedFiles As System.Collections.Generic.List(Of cExtModuleAssociatedFile))
        associatedFiles.Add(New cExtModuleAssociatedFile() With {.sourceFile = "Modele.xls", .destFile = "Modele.xls"})
        associatedFiles.Add(New cExtModuleAssociatedFile() With {.sourceFile = "EvvaNia_HitP.xls", .destFile = "EvvaNia_HitP.xls"})
        associatedFiles.Add(New cExtModuleAssociatedFile() With {.sourceFile = "EvvaNia_PoidsAccess.xls", .destFile = "EvvaNia_PoidsAccess.xls"})
    End Sub


    Public Shared Sub Entretient()
        cAnalyse.Entretient()
    End Sub

    ''' <summary>
    ''' Pre-fills the dialog from cfg; on Cancel, cfg stays as it was and nothing is saved. On OK,
    ''' the values are copied back and saved before the analysis starts, so the chosen dates persist
    ''' even if the analysis fails.
    ''' </summary>
    Public Shared Sub Analyse()
        Using frm As New frmDates
            frm.StartDateN = cfg.StartDateN
            frm.EndDateN = cfg.EndDateN
            frm.StartDateNMoins1 = cfg.StartDateNMoins1
            frm.EndDateNMoins1 = cfg.EndDateNMoins1
            frm.StartDateHitParade = cfg.StartDateHitParade
            frm.EndDateHitParade = cfg.EndDateHitParade
            frm.CritHitParade = cfg.idCritHitParade
            frm.CritAccessoires = cfg.idCritAccessoires
            If frm.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            cfg.StartDateN = frm.StartDateN
            cfg.EndDateN = frm.EndDateN
            cfg.StartDateNMoins1 = frm.StartDateNMoins1
            cfg.EndDateNMoins1 = frm.EndDateNMoins1
            cfg.StartDateHitParade = frm.StartDateHitParade
            cfg.EndDateHitParade = frm.EndDateHitParade
            cfg.idCritHitParade = frm.CritHitParade
            cfg.idCritAccessoires = frm.CritAccessoires

            SaveConfig()
        End Using

        ' Runs after the dialog is disposed, using the freshly updated cfg.
        cAnalyse.Analyse(cfg)
    End Sub

    Public Shared Sub HitParade()
        cHitParade.HitParade()
    End Sub

    Public Shared Sub PoidsAccess()
        ' Uses the accessories criterion last set in the Analyse dialog or loaded from the file.
        cPoidsAccess.PoidsAccess(cfg.idCritAccessoires)
    End Sub

    Public Shared Sub StockDetail()
        Using frm As New frmArticleRechercheBook
            frm.ShowDialog()
        End Using
    End Sub

    Public Shared Sub Salaires()
        Using frm As New frmSalaires
            frm.ShowDialog()
        End Using
    End Sub

    Public Shared Sub ShowSalaires()
        Using frm As New frmStatSalaire
            frm.ShowDialog()
        End Using
    End Sub

    Public Shared Sub PAM()

        ' The comparison is made after lowercasing, so letter case is ignored; a Nothing answer
        ' exits without doing anything.
        Dim ans As String = GetInput("Mot de passe", 15, True)
        If ans Is Nothing OrElse ans.ToLower <> "<mot_de_passe>" Then
            Exit Sub
        End If

        ' The rest of the routine runs only when the store selection is confirmed.
        If gMagSelector.SelectMultiElem("Magasins à analyser") Then
            chaineMagList.Clear()

            For i As Integer = 0 To gMagSelector.SelectedElemList.Count - 1
                chaineMagList.Add(CInt(gMagSelector.SelectedElemList(i)("id")))
            Next

            Using dc As New selraFenDataClassesDataContext(gDBConfigMgr.cxString)
                ' Writes the SQL that LINQ to SQL generates to the console.
                dc.Log = Console.Out


                ' Lists every distinct model/colour pair in stock in any store, not just the
                ' chosen ones, skipping id 0. Results are ordered by model descending, then colour
                ' name. The query is deferred and only runs when the loop enumerates it.
                Dim lArts = From s In dc.StockMags
                            Join a In dc.Articles On s.idArt Equals a.id
                            Where a.idMod <> 0 And a.idCoul <> 0
                            Select idMod = a.idMod, idCoul = a.idCoul, nomMod = a.Model.nom, nomCoul = a.couleur.nom, dernierPA = a.dernierPA Distinct Order By idMod Descending, nomCoul

                ' One row per stock line in the chosen stores, each carrying that line's average
                ' purchase price.
                Dim lST = From s In dc.StockMags
                          Join a In dc.Articles On s.idArt Equals a.id
                          Where chaineMagList.Contains(s.idMag)
                         Select idMod = a.idMod, idCoul = a.idCoul, prixAchatMoy = s.prixAchatMoy

                ' Counts how many stock lines share each price per pair. For example, three lines
                ' at 12.5 and one at 13 give two rows, with cnt 3 and 1. ToList loads the counts
                ' once, so the loop filters them in memory.
                Dim lPAM = (From st In lST
                           Group st By idMod = st.idMod, idCoul = st.idCoul, prixAchatMoy = st.prixAchatMoy Into g = Group
                           Select idMod, idCoul, prixAchatMoy, cnt = g.Count Distinct Order By cnt Descending).ToList

                Dim lStockArt = From st In dc.StockMags
                              Join a In dc.Articles On st.idArt Equals a.id
                              Where chaineMagList.Contains(st.idMag)
                              Select st, a

                ' Total quantity per model/colour across the chosen stores, also loaded into
                ' memory.
                Dim lSto = (From sa In lStockArt
                          Group sa By idMod = sa.a.idMod, idCoul = sa.a.idCoul Into g = Group
                         Select idMod, idCoul, sto = g.Sum(Function(x) x.st.quantite)).ToList

                ' Keys are prices and values are line counts; keys are distinct because the
                ' grouping included the price.
                Dim pamList As New Generic.Dictionary(Of Double, Integer)

                ' A single dialog instance is reused for every pair.
                Using chg As New frmChangePAM
                    For Each ligne In lArts
                        ' Keeps the interface responsive during a potentially long walk.
                        Application.DoEvents()

                        Dim stoLigne = lSto.Where(Function(x) x.idMod = ligne.idMod And x.idCoul = ligne.idCoul).FirstOrDefault
                        ' Pairs that are absent from the chosen stores, or whose total quantity is
                        ' zero, are skipped.
                        If stoLigne IsNot Nothing AndAlso stoLigne.sto <> 0 Then
                            ' Only pairs with more than one distinct average price are presented
                            ' to the user.
                            If (lPAM.Where(Function(x) x.idMod = ligne.idMod And x.idCoul = ligne.idCoul).Count > 1) Then
                                pamList.Clear()
                                For Each pamLigne In lPAM.Where(Function(x) x.idMod = ligne.idMod And x.idCoul = ligne.idCoul)
                                    pamList.Add(CDbl(pamLigne.prixAchatMoy), pamLigne.cnt)
                                Next

                                ' Abort ends the whole walk. OK writes the chosen price through
                                ' UpdateStockPA, with 0 as its second argument. Any other result
                                ' leaves the pair unchanged and moves on.
                                Select Case chg.ShowDialog(ligne.nomMod, ligne.nomCoul, CDbl(ligne.dernierPA), pamList)
                                    Case Windows.Forms.DialogResult.Abort
                                        Exit For
                                    Case Windows.Forms.DialogResult.OK
                                        dc.UpdateStockPA(ligne.idMod, 0, ligne.idCoul, CDec(chg.Result))
                                End Select
                            End If
                        End If
                    Next
                End Using
            End Using

        End If

    End Sub

    Public Shared Sub Retrocession()
        Using frm As New cImportBL
            ' False here and True in Client select the kind of voucher that ImportBL creates.
            frm.ImportBL(False)
        End Using
    End Sub

    Public Shared Sub Client()
        Using frm As New cImportBL
            frm.ImportBL(True)
        End Using
    End Sub

    ''' <summary>
    ''' When the file is missing, the current defaults are written so it exists from then on;
    ''' otherwise, deserialising replaces the cfg instance.
    ''' </summary>
    Private Shared Sub LoadConfig()

        If My.Computer.FileSystem.FileExists(configFile) Then
            Dim ser As New XmlSerializer(GetType(cCysaZoConfig))
            Using fs As New System.IO.FileStream(configFile, IO.FileMode.Open)
                cfg = CType(ser.Deserialize(fs), cCysaZoConfig)
            End Using
        Else
            SaveConfig()
        End If

    End Sub

    Private Shared Sub SaveConfig()
        Dim ser As New XmlSerializer(GetType(cCysaZoConfig))
        ' FileMode.Create truncates any existing file, so the saved XML fully replaces the
        ' previous content.
        Using fs As New System.IO.FileStream(configFile, IO.FileMode.Create)
            ser.Serialize(fs, cfg)
            fs.Close()
        End Using

    End Sub

End Class
