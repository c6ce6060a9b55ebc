' Loads the control's icons and one cursor from resources embedded in the executing assembly, and
' releases them when the control is disposed. InstantiateImages tests each manifest resource name
' against an ordered chain of suffix patterns and stores the result in a private field. It also
' sets three button images from the icons it loads. A field whose resource is absent stays
' Nothing. Dispose walks the same fields and disposes each one that is not Nothing, so a new icon
' field has to be added to both methods.
Option Compare Text
Option Explicit On
Option Strict On
Imports Fenlazo.Surveyor.SurveyorGraphics.Controls
Imports Fenlazo.Surveyor.SurveyorGraphics.ObjectLibraries
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorMapSurface
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.UserControls.GraphicSearch


Partial Public Class ctlVerticalTabbedStrip
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' InstantiateImages sets each icon field only from the embedded resource whose name matches
    ''' its pattern. A field stays Nothing if no such resource exists. Each Linked and UnLinked pair
    ''' is loaded from two separate resources.
    ''' </summary>
    Private mIconControlZone As System.Drawing.Icon
    Private mIconLocationBoundaryUnLinked As System.Drawing.Icon
    Private mIconLocationBoundaryLinked As System.Drawing.Icon
    Private mIconControllerBoundaryUnLinked As System.Drawing.Icon
    Private mIconControllerBoundaryLinked As System.Drawing.Icon
    Private mIconSubgroupBoundaryUnLinked As System.Drawing.Icon
    Private mIconSubgroupBoundaryLinked As System.Drawing.Icon
    Private mIconVIHUnLinked As System.Drawing.Icon
    Private mIconVIHLinked As System.Drawing.Icon
    Private mIconRCVUnLinked As System.Drawing.Icon
    Private mIconRCVLinked As System.Drawing.Icon
    Private mIconSprinklerUnLinked As System.Drawing.Icon
    Private mIconSprinklerLinked As System.Drawing.Icon
    Private mIconControllerUnLinked As System.Drawing.Icon
    Private mIconControllerLinked As System.Drawing.Icon
    Private mIconBlocKCategory As System.Drawing.Icon
    Private mIconBlocKLibrary As System.Drawing.Icon
    Private mIconNewMapObject As System.Drawing.Icon
    ''' <summary>
    ''' The only Cursor among these fields. It is built from a .cur resource, and Dispose releases
    ''' it separately because it cannot go into the Icon array.
    ''' </summary>
    Private mCursorObjectLinked As System.Windows.Forms.Cursor
    Private mIconDistributionPipes As System.Drawing.Icon
    Private mIconPressurizedLateralPipes As System.Drawing.Icon
    Private mIconGravityLateralPipes As System.Drawing.Icon
    ''' <summary>
    ''' Holds a clone of mIconManagementGroup rather than an icon loaded from its own resource, so
    ''' it is a separate object that Dispose releases alongside the original.
    ''' </summary>
    Private mIconManagementGroup_16 As System.Drawing.Icon
    Private mIconSurveyorObjectCategory_16 As System.Drawing.Icon
    Private mIconNewMapObjectUtility As System.Drawing.Icon
    Private mIconDistributionPipe As System.Drawing.Icon
    Private mIconPressurizedLateral As System.Drawing.Icon
    Private mIconGravityLateral As System.Drawing.Icon
    Private mIconManagementGroup As System.Drawing.Icon
    Private mIconSubgroupUnLinked As System.Drawing.Icon
    Private mIconSubgroupLinked As System.Drawing.Icon
    Private mIconStationUnLinked As System.Drawing.Icon
    Private mIconStationLinked As System.Drawing.Icon
    ''' <summary>
    ''' Receives any exception raised while loading resources. It is not assigned here, so it needs
    ''' a value before InstantiateImages runs.
    ''' </summary>
    Private mUnexpectedExceptionHandler As L337Toolkit.UnexpectedExceptionHandler

#Region " Icon Instantiation "

    ''' <summary>
    ''' Scans the executing assembly's manifest resource names once. For the first branch in the
    ''' ElseIf chain that a name satisfies, it opens that resource's stream and builds an Icon or
    ''' Cursor from it. Names that match no branch are skipped. If two resources match the same
    ''' branch, the later one in the list replaces the field.
    ''' </summary>
    Private Sub InstantiateImages()

        Dim resources() As String
        Dim asm As System.Reflection.Assembly
        Dim i As Integer
        Dim sAsmName As String
        ' Shared across loop iterations. It holds the stream opened for the current resource and
        ' is reset to Nothing after closing, so the Finally block only closes a stream that was
        ' still open when an exception escaped.
        Dim fStream As System.IO.Stream = Nothing

        Try

            asm = System.Reflection.Assembly.GetExecutingAssembly
            sAsmName = asm.GetName.Name.ToString
            resources = asm.GetManifestResourceNames

            ' GetUpperBound(0) is -1 when the assembly has no resources. The loop body then never
            ' runs and every field stays Nothing.
            For i = 0 To resources.GetUpperBound(0)

                ' With a leading * and Option Compare Text, Like matches any name ending in this
                ' suffix in any letter case. For example, Project.Images.controlzone.ICO passes
                ' this test.
                If resources(i) Like "*.ControlZone.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconControlZone = New Icon(fStream)

                ElseIf resources(i) Like "*.LocationBoundaryUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconLocationBoundaryUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.LocationBoundaryLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconLocationBoundaryLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.ControllerBoundaryUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconControllerBoundaryUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.ControllerBoundaryLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconControllerBoundaryLinked = New Icon(fStream)


                ElseIf resources(i) Like "*.SubgroupBoundaryUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSubgroupBoundaryUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.SubgroupBoundaryLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSubgroupBoundaryLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.VIHUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconVIHUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.VIHLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconVIHLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.RCVUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconRCVUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.RCVLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconRCVLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.OtherSprinklerUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSprinklerUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.OtherSprinklerLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSprinklerLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.ControllerUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconControllerUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.ControllerLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconControllerLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.ManagementGroup.ico" Then

                    ' Besides loading the icon, this branch clones it and assigns a bitmap of the
                    ' clone to btnViewSurveyorObjectsByMGRP. If the resource is missing, this
                    ' assignment never happens.
                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconManagementGroup = New Icon(fStream)
                    mIconManagementGroup_16 = CType(mIconManagementGroup.Clone, Icon)
                    Me.btnViewSurveyorObjectsByMGRP.Image = mIconManagementGroup_16.ToBitmap

                ElseIf resources(i) Like "*.SubgroupUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSubgroupUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.SubgroupLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSubgroupLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.StationUnLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconStationUnLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.StationLinked.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconStationLinked = New Icon(fStream)

                ElseIf resources(i) Like "*.BlockCategory.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconBlocKCategory = New Icon(fStream)

                ElseIf resources(i) Like "*.Blocklibrary.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconBlocKLibrary = New Icon(fStream)

                ElseIf InStr(resources(i), "New Map Object", vbTextCompare) > 0 Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconNewMapObject = New Icon(fStream)

                ElseIf resources(i) Like "*.DistributionPipe.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconDistributionPipe = New Icon(fStream)

                ElseIf resources(i) Like "*.DistributionPipes.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconDistributionPipes = New Icon(fStream)

                ElseIf resources(i) Like "*.PressurizedLateral.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconPressurizedLateral = New Icon(fStream)

                ElseIf resources(i) Like "*.PressurizedLateralPipes.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconPressurizedLateralPipes = New Icon(fStream)

                ElseIf resources(i) Like "*.NonPressurizedLateral.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconGravityLateral = New Icon(fStream)

                ElseIf resources(i) Like "*.NonPressurizedLateralPipes.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconGravityLateralPipes = New Icon(fStream)

                ElseIf resources(i) Like "*.ObjectLinked.cur" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mCursorObjectLinked = New Cursor(fStream)

                ElseIf resources(i) Like "*.MapObjectCreationUtility.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconNewMapObjectUtility = New Icon(fStream)
                    Me.btnViewGraphicObjects.Image = mIconNewMapObjectUtility.ToBitmap

                ElseIf resources(i) Like "*.vsx_16.ico" Then

                    fStream = asm.GetManifestResourceStream(resources(i))
                    mIconSurveyorObjectCategory_16 = New Icon(fStream)
                    Me.btnViewSurveyorObjectsByController.Image = mIconSurveyorObjectCategory_16.ToBitmap
                End If
                ' Runs for every resource, whether it matched or not. After a name that matched
                ' nothing, fStream is already Nothing, so only the stream just opened is closed
                ' before the next name is examined.
                If fStream IsNot Nothing Then
                    fStream.Close()
                    fStream = Nothing
                End If
            Next


        Catch ex As Exception
            ' Any exception thrown while loading ends the whole scan. Resources later in the list
            ' are not loaded, and their fields keep their previous values.
            mUnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            ' Closes the stream that was open when an exception was thrown. After normal
            ' completion fStream is already Nothing and nothing happens here.
            If fStream IsNot Nothing Then fStream.Close()
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Disposes the components container, every loaded icon and the cursor, but only when disposing
    ''' is True. The base class is called in both cases.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' The array is built from the fields' current values at dispose time. Icons that were
            ' never loaded appear as Nothing and are skipped by the check below.
            For Each ico As Icon In New Icon() {mIconControlZone, mIconLocationBoundaryUnLinked,
                    mIconLocationBoundaryLinked, mIconControllerBoundaryUnLinked, mIconControllerBoundaryLinked,
                    mIconSubgroupBoundaryUnLinked, mIconSubgroupBoundaryLinked, mIconVIHUnLinked, mIconVIHLinked,
                    mIconRCVUnLinked, mIconRCVLinked, mIconSprinklerUnLinked, mIconSprinklerLinked,
                    mIconControllerUnLinked, mIconControllerLinked, mIconBlocKCategory, mIconBlocKLibrary,
                    mIconNewMapObject, mIconDistributionPipes, mIconPressurizedLateralPipes,
                    mIconGravityLateralPipes, mIconManagementGroup_16, mIconSurveyorObjectCategory_16,
                    mIconNewMapObjectUtility, mIconDistributionPipe, mIconPressurizedLateral,
                    mIconGravityLateral, mIconManagementGroup, mIconSubgroupUnLinked, mIconSubgroupLinked,
                    mIconStationUnLinked, mIconStationLinked}
                If ico IsNot Nothing Then ico.Dispose()
            Next
            ' The cursor is disposed on its own because it is not an Icon and cannot be placed in
            ' the array above.
            If mCursorObjectLinked IsNot Nothing Then mCursorObjectLinked.Dispose()
        End If
        ' Called outside the If, so the base UserControl releases its own resources whether
        ' disposing is True or False.
        MyBase.Dispose(disposing)
    End Sub

End Class
