Imports System.Reflection
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore.CoreFramework
Imports Xunit

' The map container follows the selection in the tree: off the home screen, a selected system
' places it in the system tabs' map view.
Public Class MapContainerTests

    ''' <summary>
    ''' Only properties are searched, public or not, on the form's own type; fields and private
    ''' members of base types are not. A name with no such property ends in an exception, not
    ''' Nothing.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    <Fact>
    Public Sub SelectingTheSystemPlacesTheMapInTheSystemMapView()
        Using main As New IMMSGUI.frmMainGUI
            Dim sys As IMMSSystem = CType(Member(main, "_Priam"), IMMSSystem)
            Dim tabs As Infragistics.Win.UltraWinTabControl.UltraTabControl = CType(Member(main, "tabSystemProgramming"), Infragistics.Win.UltraWinTabControl.UltraTabControl)
            ' These shared settings are what the map placement checks: graphics on, a screen other
            ' than home, no load in progress and the tree out of home mode. Each is set before the
            ' selection changes.
            ApplicationFeaturesManager.GraphicsEnabled = True
            ApplicationFeaturesManager.ApplicationScreen = GenericCommManager.mdlDeclarations.ApplicationScreen_e.Programming
            ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False
            CType(Member(main, "ltvLeftTree"), RenvaVio.ctlLeftTreeview).HomeMode = False
            ' Selecting the system is what moves the map container, so this line comes last.
            sys.SelectedObject = sys
            Assert.True(tabs.SharedControls.Contains(CType(Member(main, "ctlMapContainer1"), Control)))
        End Using
    End Sub
End Class
