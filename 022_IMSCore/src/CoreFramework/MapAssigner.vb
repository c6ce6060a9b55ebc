' Wraps one ISystemDevice so that it can be shown by name and linked to an SMMapReference.
' SiteBase objects are handled through their typed members. Any other device is reached by late
' binding on a member named MapReference, and failures either become Nothing or are ignored.
Namespace CoreFramework
Public Class MapAssigner

    Private m_clientobj As GenericCommManager.mdlDeclarations.ISystemDevice

    ''' <summary>
    ''' Browsable(False) hides the wrapped device from property grids.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property ClientObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return m_clientobj
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)
            m_clientobj = value
        End Set
    End Property

    Public ReadOnly Property DisplayText() As String
        Get
            ' With no client the getter returns Nothing. A site shows its FullName, and any other
            ' device shows its ToString text.
            If (Not m_clientobj Is Nothing) Then
                If (TypeOf m_clientobj Is SiteBase) Then
                    Dim t As SiteBase = CType(m_clientobj, SiteBase)
                    Return t.FullName
                Else
                    Return m_clientobj.ToString()
                End If
            End If
        End Get
    End Property


    Public Property MapReference() As SMMapReference
        Get
            If (Not m_clientobj Is Nothing) Then
                If (TypeOf m_clientobj Is SiteBase) Then
                    Dim t As SiteBase = CType(m_clientobj, SiteBase)
                    Return t.MapReference
                Else
                    Try
                        ' This is a late-bound call; a device without a readable mapreference
                        ' member throws, and the catch returns Nothing.
                        Return CType(CObj(m_clientobj).mapreference, SMMapReference)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal value As SMMapReference)
            If (Not m_clientobj Is Nothing) Then
                If (TypeOf m_clientobj Is SiteBase) Then
                    Dim t As SiteBase = CType(m_clientobj, SiteBase)
                    t.MapReference = value
                Else
                    Try
                        ' A device that lacks a writable MapReference member throws here, and the
                        ' assignment is dropped without notice. With no client, the setter does
                        ' nothing.
                        CObj(m_clientobj).MapReference = value
                    Catch ex As Exception
                    End Try
                End If

            End If

        End Set
    End Property

    Public Sub New(ByVal clientObj As GenericCommManager.mdlDeclarations.ISystemDevice)
        Try
            m_clientobj = clientObj
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
