' Creates the COGO palette set once, shows it, and keeps its visibility in step with drawings
' becoming current, closing and the application quitting. COGOPalette resets the shared traverse,
' registers the MText draw overrule, builds the palette and subscribes to document and quit events
' on first use, then calls ShowPalette. The shared state is m_ps, g_bShowOnDwgDoc (whether the
' palette should reappear when a drawing becomes current), g_lastDoc and m_bAppQuitStarted, which
' blocks any further showing once quitting has begun. ShowPalette, HidePalette and PaletteVisible
' use m_ps without a null check, so COGOPalette must have run first.
Imports Autodesk.AutoCAD.Windows
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcadCore = Autodesk.AutoCAD.ApplicationServices.Core
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class Commands

    Friend Shared m_ps As PaletteSet = Nothing
    Public Shared g_bShowOnDwgDoc As Boolean = False
    Private Shared g_lastDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
    Private Shared m_bAppQuitStarted As Boolean = False

    <CommandMethod("COGOPalette")> _
    Public Sub COGOPalette()
        If CheckFunctionalityExpired() Then Exit Sub
        Dim acadDocMgr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
        Dim acadDoc As Autodesk.AutoCAD.ApplicationServices.Document
        Dim pt2dCurrentView As Point2d

        acadDocMgr = Application.DocumentManager
        acadDoc = acadDocMgr.MdiActiveDocument
        pt2dCurrentView = acadDoc.Editor.GetCurrentView().CenterPoint

        ' Each run replaces the traverse, so its point of beginning is always the centre of the
        ' current view, with Z set to 0.
        g_traverse = New Traverse()
        g_traverse.POB = New Point3d(pt2dCurrentView.X, pt2dCurrentView.Y, 0)

        ' The overrule is created and registered only once per session, but global overruling is
        ' switched on again on every run.
        If _do Is Nothing Then
            _do = New MyDrawOverrule
            Overrule.AddOverrule(RXObject.GetClass(GetType(MText)), _do, True)
        End If
        Overrule.Overruling = True

        ' The palette and its event handlers are set up only on the first run, so later runs never
        ' add the handlers twice.
        If m_ps Is Nothing Then
            m_ps = New PaletteSet(My.Resources.AECCCGP_STR_PALETTESET_COGO_EDITOR)
            m_DataGridPage = New DataGridPage()
            m_ps.Add(My.Resources.AECCCGP_STR_PAGE_ENTRY, m_DataGridPage)
            m_ps.Add(My.Resources.AECCCGP_STR_PAGE_BALANCE, New BalancePage())
            m_ps.DockEnabled = DockSides.Bottom

            ' The starting dock side is recorded so that TrackDockState can later report a change.
            g_lastDockSide = m_ps.Dock()

            AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf OnDocumentBecameCurrent
            AddHandler Application.DocumentManager.DocumentDestroyed, AddressOf OnDocumentDestroyed
            AddHandler Application.QuitWillStart, AddressOf OnAppQuitWillStart
        End If

        ShowPalette()

    End Sub

    <CommandMethod("internalRecallCOGOPalette", CommandFlags.NoHistory Or CommandFlags.NoUndoMarker)> _
    Public Sub InternalRecallCOGOPalette()
        If Not PaletteVisible Then
            ShowPalette()
        End If
    End Sub

    Public Shared Sub ShowPalette()
        ' Once quitting has started, the palette is never shown again.
        If m_bAppQuitStarted = True Then Exit Sub
        m_ps.Visible = True
        ' Recording the current drawing lets OnDocumentBecameCurrent ignore a later event for the
        ' same document.
        g_lastDoc = AcadCore.Application.DocumentManager.MdiActiveDocument
        g_bShowOnDwgDoc = True
    End Sub 'ShowPalette

    ''' <summary>
    ''' True hides the palette but keeps it marked to reappear when a drawing becomes current. False
    ''' hides it for good until it is shown again.
    ''' </summary>
    Public Shared Sub HidePalette(ByVal showOnDwgDoc As Boolean)
        m_ps.Visible = False
        If showOnDwgDoc = True Then
            g_bShowOnDwgDoc = True
        Else
            g_bShowOnDwgDoc = False
        End If
    End Sub 'HidePalette

    Public Shared ReadOnly Property PaletteVisible() As Boolean
        Get
            Return m_ps.Visible
        End Get
    End Property

    ''' <summary>
    ''' Reports each dock change only once. For example, a move from Bottom to floating returns True
    ''' on the next call and False afterwards.
    ''' </summary>
    Public Shared Function TrackDockState() As Boolean
        If m_ps.Dock <> g_lastDockSide Then
            g_lastDockSide = m_ps.Dock
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared g_lastDockSide As DockSides

#Region "event handlers"

    Private Shared Sub OnDocumentBecameCurrent(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If (m_bAppQuitStarted = True) Then Exit Sub
        If m_ps Is Nothing Then Exit Sub 'possible if something is doing COM automation
        If e.Document = g_lastDoc Then Exit Sub
        ' With no current drawing, the palette is hidden but stays marked so that it returns with
        ' the next drawing.
        If e.Document Is Nothing Then
            If PaletteVisible Then
                HidePalette(True)
            End If
        ElseIf PaletteVisible = False AndAlso g_bShowOnDwgDoc = True Then
            ShowPalette()
        End If
        g_lastDoc = e.Document

    End Sub 'OnDocumentBecameCurrent

    Private Shared Sub OnDocumentDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentDestroyedEventArgs)
        If m_ps Is Nothing Then Exit Sub 'possible if something is doing COM automation
        ' Settings are saved on every drawing close, even after quitting has begun.
        My.Settings.Save()

        If (m_bAppQuitStarted = True) Then Exit Sub
        ' does mdiactivedocument return the document being destroyed?
        Dim activeDoc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        ' Only when no drawing remains open is the palette hidden. g_lastDoc is cleared so that
        ' the next current drawing counts as a change.
        If activeDoc Is Nothing Then
            If PaletteVisible Then
                HidePalette(True)
            End If
            g_lastDoc = Nothing
        End If
    End Sub 'OnDocumentDestroyed

    Private Shared Sub OnAppQuitWillStart(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Hiding comes before the flag is set, because ShowPalette and the event handlers check
        ' that flag to stay inactive from then on.
        HidePalette(False)

        m_bAppQuitStarted = True
    End Sub 'OnAppQuitWillStart


#End Region 'event handlers

End Class
