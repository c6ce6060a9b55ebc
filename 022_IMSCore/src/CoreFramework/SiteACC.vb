' Holds ACC-specific site data: a write-delay flag that marks the site Updated outside a load, two
' fixed-size arrays of flow totals and the last communication status snapshot. It also counts the
' controllers that are in use, optionally only those with an address in range. FullName prefixes
' the site name with its LocalID in parentheses, padded to two digits.
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
    Public Class SiteACC
        Inherits SiteBase


#Region " Fields"


        Private mSngFlowTotals() As Single
        Private mSngFlowTotalsOtherDay() As Single

        Private mblnUseWriteDelay As Boolean

#End Region

#Region " Properties"

        Public Overloads Property UseWriteDelay() As Boolean
            Get
                Return mblnUseWriteDelay
            End Get
            Set(ByVal Value As Boolean)
                mblnUseWriteDelay = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated
            End Set
        End Property

        Public Property FlowTotals() As Single()
            Get
                Return mSngFlowTotals
            End Get
            Set(ByVal Value As Single())
                ' Assigning an array replaces the reference and leaves DataStatus as it is, as
                ' does the other flow-totals setter.
                mSngFlowTotals = Value
            End Set
        End Property

        Public Property FlowTotalsOtherDay() As Single()
            Get
                Return mSngFlowTotalsOtherDay
            End Get
            Set(ByVal Value As Single())
                mSngFlowTotalsOtherDay = Value
            End Set
        End Property

#End Region
#Region " Constructor"
        Public Sub New()
            MyBase.New()

            ' ReDim with upper bound 7 gives each array eight elements, indexes 0 to 7.
            ReDim mSngFlowTotals(7)
            ReDim mSngFlowTotalsOtherDay(7)

        End Sub
#End Region

#Region " public methods"

        ''' <summary>
        ''' Has no As clause, so the Integer count is returned as Object.
        ''' </summary>
        Public Function GetValidControllerCount(Optional blnWithValidAddress As Boolean = False)

            Dim intSitesRet As Integer

            For Each cntlr As ACCController In SiteControllers

                ' Controllers of type No_Controller are never counted. With blnWithValidAddress,
                ' only addresses 1 to 999 count: addresses 0, 12 and 1000 give 3 without the flag
                ' and 1 with it.
                If cntlr.ControllerType = IMMSEnums.ControllerType_e.No_Controller Then
                    Continue For
                Else

                    If Not blnWithValidAddress Then
                        intSitesRet += 1
                    Else
                        If cntlr.ControllerAddress > 0 And cntlr.ControllerAddress <= 999 Then
                            intSitesRet += 1
                        End If

                    End If


                End If

            Next
            Return intSitesRet
        End Function

#End Region
#Region " DLL Com Properties"

        Public Overrides ReadOnly Property FullName() As String
            Get
                Dim strCurrLocalId As String

                ' Single-digit IDs are padded: LocalID 7 gives "(07) " before the site name, while
                ' 12 gives "(12) ".
                If LocalID < 10 Then
                    strCurrLocalId = "(" & Format(LocalID, "00") & ") "
                Else
                    strCurrLocalId = "(" & LocalID & ") "
                End If

                Return strCurrLocalId & SiteName
            End Get
        End Property

        ''' <summary>
        ''' Initialized with the object, so the property returns a snapshot before any has been
        ''' assigned.
        ''' </summary>
        Private comStatusSnapShot As New GenericCommManager.mdlDeclarations.ComStatusSnapShotForController
        Public Property LastComStatusSnapshot() As GenericCommManager.mdlDeclarations.ComStatusSnapShotForController
            Get
                Return comStatusSnapShot
            End Get
            Set(ByVal Value As GenericCommManager.mdlDeclarations.ComStatusSnapShotForController)
                comStatusSnapShot = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
