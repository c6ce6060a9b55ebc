Imports System.Reflection

Namespace CoreFramework
''' <summary>
''' A settings object made of sync flags. Clone copies it through reflection instead of through a
''' hand-written member list.
''' </summary>
<Serializable()> _
Public Class ControllerSynchStatus
    Implements System.ICloneable
    Implements IACCSynchProperties


    ''' <summary>
    ''' Shared, so there is one value for all instances. Clone cannot give a copy its own value;
    ''' writing it on the copy writes the same shared value back.
    ''' </summary>
    Shared Property LoadingDataBase() As Boolean
        Get
            Return ControllerSynchStatus._LoadingDataBase
        End Get
        Set(ByVal Value As Boolean)
            ControllerSynchStatus._LoadingDataBase = Value
        End Set
    End Property
    Private Shared _LoadingDataBase As Boolean = False

    Public Property IsPopulatingGUI() As Boolean
        Get
            Return Me._IsPopulatingGUI
        End Get
        Set(ByVal value As Boolean)
            Me._IsPopulatingGUI = value
        End Set
    End Property

    ''' <summary>
    ''' Because this starts True, every Set* setter below ignores writes until IsPopulatingGUI is
    ''' set to False.
    ''' </summary>
    Private _IsPopulatingGUI As Boolean = True

#Region "IACCSynchProperties Members"

    Public Property SetContactInformation() As Boolean Implements IACCSynchProperties.SetContactInformation
        Get
            Return Me._SetContactInformation
        End Get
        Set(ByVal Value As Boolean)
            ' While the GUI is populating, the write is dropped without an error and the old value
            ' stays. The same rule applies to every flag below.
            If Not _IsPopulatingGUI Then
                Me._SetContactInformation = Value
            End If


        End Set
    End Property
    ''' <summary>
    ''' This is the only flag that defaults to False; all the others default to True.
    ''' </summary>
    Private _SetContactInformation As Boolean = False

    Public Property SetControllerFlowSensor() As Boolean Implements IACCSynchProperties.SetControllerFlowSensor
        Get
            Return Me._SetControllerFlowSensor
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetControllerFlowSensor = Value
            End If

        End Set
    End Property
    Private _SetControllerFlowSensor As Boolean = True

    Public Property SetControllerSensorConfiguration() As Boolean Implements IACCSynchProperties.SetControllerSensorConfiguration
        Get
            Return Me._SetControllerSensorConfiguration
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetControllerSensorConfiguration = Value
            End If

        End Set
    End Property
    Private _SetControllerSensorConfiguration As Boolean = True


    Public Property SetControllerStartTimeOption() As Boolean Implements IACCSynchProperties.SetControllerStartTimeOption
        Get
            Return Me._SetControllerStartTimeOption
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetControllerStartTimeOption = Value
            End If

        End Set
    End Property
    Private _SetControllerStartTimeOption As Boolean = True

    Public Property SetFieldControllerProgramHeader() As Boolean Implements IACCSynchProperties.SetFieldControllerProgramHeader
        Get
            Return Me._SetFieldControllerProgramHeader
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetFieldControllerProgramHeader = Value
            End If

        End Set
    End Property
    Private _SetFieldControllerProgramHeader As Boolean = True

    Public Property SetFieldControllerProgramStationSSGRuntimeData() As Boolean Implements IACCSynchProperties.SetFieldControllerProgramStationSSGRuntimeData
        Get
            Return Me._SetFieldControllerProgramStationSSGRuntimeData
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetFieldControllerProgramStationSSGRuntimeData = Value
            End If

        End Set
    End Property
    Private _SetFieldControllerProgramStationSSGRuntimeData As Boolean = True

    Public Property SetProgramNames() As Boolean Implements IACCSynchProperties.SetProgramNames
        Get
            Return Me._SetProgramNames
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetProgramNames = Value
            End If

        End Set
    End Property
    Private _SetProgramNames As Boolean = True

    Public Property SetPumpMasterValveOperation() As Boolean Implements IACCSynchProperties.SetPumpMasterValveOperation
        Get
            Return Me._SetPumpMasterValveOperation
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetPumpMasterValveOperation = Value
            End If


        End Set
    End Property
    Private _SetPumpMasterValveOperation As Boolean = True

    Public Property SetSensorOperation() As Boolean Implements IACCSynchProperties.SetSensorOperation
        Get
            Return Me._SetSensorOperation
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetSensorOperation = Value
            End If

        End Set
    End Property
    Private _SetSensorOperation As Boolean = True

    Public Property SetSSGParameters() As Boolean Implements IACCSynchProperties.SetSSGParameters
        Get
            Return Me._SetSSGParameters
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetSSGParameters = Value
            End If

        End Set
    End Property
    Private _SetSSGParameters As Boolean = True

    Public Property SetStationParameters() As Boolean Implements IACCSynchProperties.SetStationParameters
        Get
            Return Me._SetStationParameters
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsPopulatingGUI Then
                Me._SetStationParameters = Value

            End If

        End Set
    End Property
    Private _SetStationParameters As Boolean = True

#End Region

#Region "ICloneable Members"

    ' This method creates a deep copy of the current instance.
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' An exception that no inner handler catches ends up in the empty Catch below, and Clone
        ' then returns Nothing.
        Try
            ' Get an empty copy of the settings stored in this object.
            Dim other As Object = Activator.CreateInstance(Me.GetType)
            ' fis(i) lines up with fi because both arrays come from the same runtime type. i must
            ' advance exactly once per field.
            Dim i As Integer = 0

            ' First get a list of all of the fields that need to be copied.
            Dim fis() As FieldInfo = other.GetType.GetFields

            ' Iterate through the members of this instance.
            For Each fi As FieldInfo In Me.GetType.GetFields

                ' Is this member cloneable?
                Dim ti As Type = fi.FieldType.GetInterface("ICloneable", True)
                ' GetFields() with no binding flags returns public fields only. Every field in
                ' this class is private, so its state reaches the copy through the property pass
                ' below.
                If Not (ti Is Nothing) Then

                    ' Yes -- get a copy of the member's state.
                    Dim obj As ICloneable = fi.GetValue(Me)

                    ' And add it to the empty instance.
                    Try
                        fis(i).SetValue(other, obj.Clone)
                    Catch ex As Exception
                        Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        Handler.HandleException(ex, True)
                    End Try


                Else
                    ' No! Not cloneable. Copy the value as it is.
                    Try
                        fis(i).SetValue(other, fi.GetValue(Me))
                    Catch ex As Exception
                        Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        Handler.HandleException(ex, True)
                    End Try


                End If


                ' This runs even after the value was copied above. A cloneable collection is first
                ' cloned whole, and then its items are cloned again.
                ti = fi.FieldType.GetInterface("IEnumerable", True)
                If Not (ti Is Nothing) Then
                    ' Enumerable. What kind of list is it?
                    Dim items As IEnumerable = CType(fi.GetValue(Me), IEnumerable)
                    Dim tiList As Type = fis(i).FieldType.GetInterface("IList", True)
                    Dim tiDict As Type = fis(i).FieldType.GetInterface("IDictionary", True)

                    ' A counter to keep track of insertion index.
                    Dim j As Integer = 0


                    ' Is it a list? If so, assume everything in that list is the same class.
                    If Not (tiList Is Nothing) Then

                        'it is a list
                        Dim gl As IList = CType(fis(i).GetValue(other), IList)

                        ' gl(j) assigns by index and never appends, so the copy's list must
                        ' already hold at least as many items as the source. If an item is
                        ' Nothing, GetType throws.
                        For Each obj2 As Object In items

                            ' Is this member cloneable?
                            ti = obj2.GetType.GetInterface("ICloneable", True)
                            If Not (ti Is Nothing) Then

                                ' Yes - so add it to the list.
                                Dim obj3 As ICloneable = CType(obj2, ICloneable)
                                gl(j) = obj3.Clone
                            End If
                            ' Move on to next index.
                            j += 1
                        Next

                    ElseIf Not (tiDict Is Nothing) Then

                        'its a dictionary
                        Dim gd As IDictionary = CType(fis(i).GetValue(other), IDictionary)

                        'now iterate over the elements of the dictionary in our object
                        j = 0
                        ' Assigning gd(el.Key) adds the key or replaces it, so the copy's
                        ' dictionary ends with every cloneable entry from the source.
                        For Each el As DictionaryEntry In items

                            ti = el.Value.GetType.GetInterface("ICloneable", True)
                            If Not (ti Is Nothing) Then

                                Dim obj3 As ICloneable = CType(el.Value, ICloneable)
                                gd(el.Key) = obj3.Clone
                            End If
                            j += 1
                        Next

                    End If

                End If


                ' Move on to the next member.
                i += 1
            Next

            ' Now let's handle the same process for properties on this class.
            Try
                ' GetProperties() includes the Shared LoadingDataBase as well as the instance
                ' flags.
                Dim pis() As PropertyInfo = other.GetType.GetProperties()
                Dim j As Integer

                i = 0 'reset

                ' The copy's Set* setters drop writes while IsPopulatingGUI is True, so clear it
                ' first and give it the source's value after the properties are copied.
                CType(other, ControllerSynchStatus).IsPopulatingGUI = False

                ' Iterate through the properties.
                For Each pi As PropertyInfo In Me.GetType.GetProperties


                    ' VB names default indexers Item. Reading one with GetValue(Me, Nothing) would
                    ' throw because it needs index arguments.
                    If pi.Name <> "Item" AndAlso pi.Name <> "IsPopulatingGUI" Then

                        ' Is this property cloneable?
                        Dim ti As Type = pi.PropertyType.GetInterface("ICloneable", True)
                        If Not (ti Is Nothing) Then

                            ' Yes -- get a copy of the property's state.
                            Dim obj As ICloneable = CType(pi.GetValue(Me, Nothing), ICloneable)

                            ' And add it to the empty instance.
                            If pi.CanWrite Then
                                Try
                                    ' On the copy, IsPopulatingGUI was set to False before this
                                    ' loop, so each Set* value sticks whatever order
                                    ' GetProperties returns.
                                    pis(i).SetValue(other, obj.Clone, Nothing)
                                Catch ex As Exception
                                    Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    Handler.HandleException(ex, True)
                                End Try

                            End If

                        Else
                            ' No! Not cloneable. Copy the value as it is.
                            If pi.CanWrite Then
                                Try
                                    pis(i).SetValue(other, pi.GetValue(Me, Nothing), Nothing)
                                Catch ex As Exception
                                    Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    Handler.HandleException(ex, True)
                                End Try

                            End If

                        End If


                        ti = pi.PropertyType.GetInterface("IEnumerable", True)
                        If Not (ti Is Nothing) Then
                            ' Enumerable. What kind of list is it?
                            Dim items As IEnumerable = CType(pi.GetValue(Me, Nothing), IEnumerable)
                            Dim tiList As Type = pis(i).PropertyType.GetInterface("IList", True)
                            Dim tiDict As Type = pis(i).PropertyType.GetInterface("IDictionary", True)

                            ' A counter to keep track of insertion index.
                            j = 0

                            ' Is it a list? If so, assume everything in that list is the same class.
                            If Not (tiList Is Nothing) Then

                                'it is a list
                                Dim gl As IList = CType(pis(i).GetValue(other, Nothing), IList)

                                For Each obj2 As Object In items

                                    ' Is this member cloneable?
                                    ti = obj2.GetType.GetInterface("ICloneable", True)
                                    If Not (ti Is Nothing) Then

                                        ' Yes - so add it to the list.
                                        Dim obj3 As ICloneable = CType(obj2, ICloneable)
                                        gl(j) = obj3.Clone
                                    End If
                                    ' Move on to next index.
                                    j += 1
                                Next

                            ElseIf Not (tiDict Is Nothing) Then

                                'its a dictionary
                                Dim gd As IDictionary = CType(pis(i).GetValue(other, Nothing), IDictionary)

                                'now iterate over the elements of the dictionary in our object
                                j = 0
                                For Each el As DictionaryEntry In items

                                    ti = el.Value.GetType.GetInterface("ICloneable", True)
                                    If Not (ti Is Nothing) Then
                                        Dim obj3 As ICloneable = CType(el.Value, ICloneable)
                                        gd(el.Key) = obj3.Clone
                                    End If
                                    j += 1
                                Next

                            End If

                        End If

                    End If

                    ' Move on to the next property.
                    i += 1

                Next

            Catch ex As Exception
                ' Reaching here leaves the copy partly populated, and Return other still hands it
                ' back.
                Dim Handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                Handler.HandleException(ex, True)
            End Try


            CType(other, ControllerSynchStatus).IsPopulatingGUI = Me.IsPopulatingGUI

            ' The new object is fully populated; return it.
            Return other

        Catch ex As Exception
        End Try

    End Function 'Clone

#End Region

End Class
End Namespace
