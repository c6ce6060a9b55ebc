' Represents a conventional site that can be flagged for transmission through ITransmissionMarker
' and that shows its name prefixed with its LocalID.
Imports System

Namespace CoreFramework
    Public Class SiteConventional
        Inherits SiteBase
        Implements GenericCommManager.mdlDeclarations.ITransmissionMarker

#Region " Fields"
        Private mblnMarkedForTransmission As Boolean

#End Region
#Region " Properties"

        Public Property MarkedForTransmission() As Boolean Implements GenericCommManager.mdlDeclarations.ITransmissionMarker.MarkedForTransmission
            Get
                Return mblnMarkedForTransmission
            End Get
            Set(ByVal Value As Boolean)
                ' Stored as given; setting it does not change DataStatus.
                mblnMarkedForTransmission = Value
            End Set
        End Property

        Public Overrides ReadOnly Property FullName() As String
            Get
                Dim strCurrLocalId As String

                ' IDs below 10 are padded to two digits: LocalID 3 yields "(03) Name" and LocalID
                ' 15 yields "(15) Name".
                If LocalID < 10 Then
                    strCurrLocalId = "(" & Format(LocalID, "00") & ") "
                Else
                    strCurrLocalId = "(" & LocalID & ") "
                End If

                Return strCurrLocalId & SiteName
            End Get
        End Property

#End Region

    End Class
End Namespace
