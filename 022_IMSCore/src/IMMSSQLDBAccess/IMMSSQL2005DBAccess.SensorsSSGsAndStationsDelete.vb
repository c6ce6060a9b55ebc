' Deletes database rows for many kinds of controller data by calling one SQL Server stored
' procedure per method. The kinds are ACC and generic non water windows, notes, ACC sensors and
' sensor responses, flow meters, custom manuals and their events, off dates, ET retrieval events
' and data points, plants, SSGs and their members, and stations. Every method takes the same path:
' open the caller's connection if it is closed, build a stored-procedure SqlCommand with the
' shared IMMSCommandTimeout, bind one or two key values, run ExecuteNonQuery and return True. No
' method here calls another, so the caller decides the order of deletions.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports DraraRen
Imports IMSCore.CoreFramework
Imports SMGraphicObjects
Imports IMSCore.GlobalUtility
Imports L337Toolkit
Imports ETCalc
Imports System.Convert
Imports SMLinkManager.GlobalUtility
#End Region

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess

#Region "Sensor Members"

#Region "ACCSensor Members"

#Region "Non Water Window Members"

        ''' <summary>
        '''  Removes an ACC non water window from the database.
        ''' </summary>
        Public Shared Function DeleteACCNonWaterWindow(ByVal idb As IDbConnection, _
                                        ByRef nww As NonWaterWindowACC) As Boolean
            ' The handler is created before the Try and given the method's name, so any failure
            ' inside, including opening the connection, is reported under that name.
            Dim ueh As New UnexpectedExceptionHandler("DeleteACCNonWaterWindow")

            Dim dbCmd As New SqlCommand
            Try
                ' Only a connection in the Closed state is opened; any other state is used as is.
                ' The method never closes the connection, so the caller keeps ownership of it and
                ' can reuse one open connection across several delete calls.
                If idb.State = ConnectionState.Closed Then idb.Open()
                ' IMMSCommandTimeout is a class-level setting that every method in this file
                ' applies in the same way, so changing it affects all of these deletes at once.
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    ' SqlCommand.Connection expects a SqlConnection, so idb must really be one.
                    ' The implicit conversion from IDbConnection throws for any other provider's
                    ' connection, and that exception lands in the Catch below.
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' The key is read from nww.NonWaterWindowID. nww is declared ByRef but never
                    ' reassigned, so the caller's reference is left unchanged.
                    .Parameters.Add(New SqlParameter("@ID ", nww.NonWaterWindowID))
                    ' With CommandType set to StoredProcedure, CommandText holds only the
                    ' procedure name, and the bound parameters are sent to it by name.
                    .CommandText = "spDelete_ACCNWW"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                ' The affected-row count returned by ExecuteNonQuery is discarded, so True is
                ' returned even when no row matched the key.
                dbCmd.ExecuteNonQuery()
                ' Disposing the command does not close the connection that was assigned to it.
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ' After the handler runs, the function reaches End Function without a Return, so
                ' it yields False, the default Boolean value. Callers can use that to tell a
                ' failed delete from a successful one.
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Removes a generic non water window. It sends both the window ID and its DeviceType, so
        ''' this procedure receives two inputs where the ACC version above receives one.
        ''' </summary>
        Public Shared Function DeleteNonWaterWindow(ByVal idb As IDbConnection, _
                                        ByRef nww As NonWaterWindow) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteNonWaterWindow")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@NonWWID ", nww.NonWaterWindowID))
                    ' DeviceType is read from the same nww object as the ID, so both values must
                    ' be set on it before the call.
                    .Parameters.Add(New SqlParameter("@DeviceType", nww.DeviceType))
                    .CommandText = "spDelete_NWW"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function
#End Region

#Region "Note Members"
        ''' <summary>
        ''' Removes one note, identified by its NoteID. Apart from the key it follows the same open,
        ''' bind, execute and return-True steps as the window deletes.
        ''' </summary>
        Public Shared Function DeleteNote(ByVal idb As IDbConnection, _
                                ByRef nt As Note) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteNote")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' Only NoteID is sent. Any other properties on nt have no effect on which row
                    ' is removed.
                    .Parameters.Add(New SqlParameter("@NoteID", nt.NoteID))
                    .CommandText = "spDelete_Note"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function
#End Region 'Note Members

#Region "ACCSensors Members"


        ''' <summary>
        ''' Removes a single ACC sensor, identified by the SensorID of the passed SensorACC.
        ''' </summary>
        Public Shared Function DeleteACCSensor(ByVal idb As IDbConnection, _
                                ByRef sen As SensorACC) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteACCSensor")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' The SensorID value is bound as read at the moment of the call. Later changes
                    ' to sen do not affect the command.
                    .Parameters.Add(New SqlParameter("@SensorID", sen.SensorID))
                    .CommandText = "spDelete_ACCSensor"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Takes a controller ID instead of a sensor object. One call therefore runs
        ''' spDelete_ACCSensors for everything that procedure matches under that controller, rather
        ''' than for a single sensor.
        ''' </summary>
        Public Shared Function DeleteACCSensors(ByVal idb As IDbConnection, _
                                ByRef ctlID As Integer) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteACCSensors")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' ctlID is declared ByRef but only read here, so the caller's integer is not
                    ' modified.
                    .Parameters.Add(New SqlParameter("@ControllerID", ctlID))
                    .CommandText = "spDelete_ACCSensors"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function


#End Region 'ACCSensors members

#Region "ACCSensorResponse Members"


        ''' <summary>
        ''' Removes one ACC sensor response, identified by the response object's ID property.
        ''' </summary>
        Public Shared Function DeleteACCSensorResponse(ByVal idb As IDbConnection, _
                                ByRef senResp As ACCSensorResponse) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteACCSensorResponse")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' The parameter is named @ACCSensorResponseID, but its value comes from the
                    ' generic ID property of senResp.
                    .Parameters.Add(New SqlParameter("@ACCSensorResponseID", senResp.ID))
                    .CommandText = "spDelete_ACCSensorResponse"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        Public Shared Function DeleteACCSensorResponses(ByVal idb As IDbConnection, _
                                ByRef ctlID As Integer) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteACCSensorResponses")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ControllerID", ctlID))
                    .CommandText = "spDelete_ACCSensorResponses"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function


#End Region 'ACCSensorResponse members

#Region "ACCFlowSensor Members"


        ''' <summary>
        ''' Deletes an ACC flow sensor by passing the FlowMeter object's ID to spDelete_FlowMeter,
        ''' so the method name and the procedure name differ.
        ''' </summary>
        Public Shared Function DeleteACCFlowSensor(ByVal idb As IDbConnection, _
                                ByRef fm As FlowMeter) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteACCFlowSensor")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' fm.ID is the only value sent. A FlowMeter whose ID has not been set sends
                    ' whatever default that property holds.
                    .Parameters.Add(New SqlParameter("@FlowMeterID", fm.ID))
                    .CommandText = "spDelete_FlowMeter"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

#End Region 'ACCFlowSensor members

#End Region 'ACCSensor Members

#End Region 'Sensor Members

#Region "CustomManual Members"

        Public Shared Function DeleteCustomManual(ByVal idb As IDbConnection, _
                                ByRef cm As CustomManual) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteCustomManual")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@CMID", cm.ID))
                    ' This procedure receives only the manual's ID. Whether its events go with it
                    ' is not handled here; DeleteCustomManualEvents removes them separately by the
                    ' same ID.
                    .CommandText = "spDelete_CM"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Removes a single custom manual event, keyed by cme.EventID rather than by a property
        ''' named ID.
        ''' </summary>
        Public Shared Function DeleteCustomManualEvent(ByVal idb As IDbConnection, _
                                ByRef cme As CustomManualEvent) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteCustomManualEvent")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@CMEID", cme.EventID))
                    .CommandText = "spDelete_CME"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function
#End Region 'CustomManual Members

#Region "CustomManualEvent Members"

        Public Shared Function DeleteCustomManuals(ByVal idb As IDbConnection, _
                                ByRef ctlID As Integer) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteCustomManuals")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ControllerID", ctlID))
                    .CommandText = "spDelete_CMs"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        Public Shared Function DeleteCustomManualEvents(ByVal idb As IDbConnection, _
                                ByRef cmID As Integer) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteCustomManualEvents")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' Example: calling with cmID = 5 and then DeleteCustomManual with a manual
                    ' whose ID is 5 sends the same @CMID value to the two procedures.
                    .Parameters.Add(New SqlParameter("@CMID", cmID))
                    .CommandText = "spDelete_CMEs"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

#End Region 'CustomManualEvent Members

#Region "OffDates Members"


        ''' <summary>
        ''' Removes one off date, identified by offdt.OffDateID.
        ''' </summary>
        Public Shared Function DeleteOffDate(ByVal idb As IDbConnection, _
                                ByRef offdt As OffDate) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteOffDate")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@OffDateID", offdt.OffDateID))
                    .CommandText = "spDelete_OffDate"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

#End Region 'OffDates Members

#Region "ET Members"

        ''' <summary>
        ''' Declared without an As clause, so the return type is Object. It returns a boxed True on
        ''' success and Nothing when an exception is handled.
        ''' </summary>
        Public Shared Function DeleteETRetrievalEvent(ByVal idb As IDbConnection, _
                                            ByRef retrEve As ETRetrivalEvent)
            Dim UEH As New UnexpectedExceptionHandler("DeleteETRetrievalEvent")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' Uses a plain @ID parameter name, the same name as in DeleteETDataPoint, but
                    ' sends it to a different procedure.
                    .Parameters.Add(New SqlParameter("@ID", retrEve.ID))

                    .CommandText = "spDelete_ETRetrievalEvent"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ' On this path the function ends without a Return, so the Object result is Nothing
                ' rather than False.
                UEH.HandleException(ex, True)

            End Try
        End Function

        ''' <summary>
        ''' Here the connection is passed ByRef and the data point ByVal, the reverse of most
        ''' methods above. Since idb is never reassigned, the caller sees no difference.
        ''' </summary>
        Public Shared Function DeleteETDataPoint(ByRef idb As IDbConnection, _
                                ByVal etpt As ETDetailDataPoint)
            Dim UEH As New UnexpectedExceptionHandler("DeleteETDataPoint")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' etpt.ID is the only value bound. The rest of the ETDetailDataPoint is
                    ' ignored.
                    .Parameters.Add(New SqlParameter("@ID", etpt.ID))
                    .CommandText = "spDelete_ETDataPoint"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                UEH.HandleException(ex, True)

            End Try
        End Function

#End Region 'ET Members

#Region "Plant Members"

        ''' <summary>
        ''' Removes one plant by PlantID. Like the ET methods it has no declared return type, so the
        ''' result is an Object holding True or Nothing.
        ''' </summary>
        Public Shared Function DeletePlant(ByRef idb As IDbConnection, _
                                    ByVal plnt As Plant)
            Dim UEH As New UnexpectedExceptionHandler("DeletePlant")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' The PlantID read from plnt is the only input the procedure receives.
                    .Parameters.Add(New SqlParameter("@PlantID", plnt.PlantID))
                    .CommandText = "spDelete_Plant"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                UEH.HandleException(ex, True)

            End Try
        End Function

#End Region 'Plant members

#Region "SSG Members"
        ''' <summary>
        ''' Removes one SSG, identified by its SSGID.
        ''' </summary>
        Public Shared Function DeleteSSG(ByVal idb As IDbConnection, _
                        ByRef ssg As SSG) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteSSG")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@SSGID", ssg.SSGID))
                    .CommandText = "spDelete_SSG"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        Public Shared Function DeleteSSGs(ByVal idb As IDbConnection, _
                    ByRef ctlID As Integer) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteSSGs")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ControllerID", ctlID))
                    .CommandText = "spDelete_SSGs"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Removes the members of one SSG. It uses the same SSGID key as DeleteSSG but calls
        ''' spDelete_SSGMembers, so the SSG row is a separate delete.
        ''' </summary>
        Public Shared Function DeleteSSGMembers(ByVal idb As IDbConnection, _
                    ByRef sg As SSG) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteSSGMembers")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' The SSG object is only read for its SSGID. Its in-memory member list, if
                    ' any, is not touched.
                    .Parameters.Add(New SqlParameter("@SSGID", sg.SSGID))
                    .CommandText = "spDelete_SSGMembers"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Removes a single SSG membership. The key is the station's SSGMemberID, not its
        ''' StationID, so the station itself is not deleted by this call.
        ''' </summary>
        Public Shared Function DeleteSSGMember(ByVal idb As IDbConnection, _
                        ByRef sta As StationACC) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteSSGMember")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    ' If SSGMemberID is unset on sta, its default value is what gets sent to the
                    ' procedure.
                    .Parameters.Add(New SqlParameter("@SSGMemberID", sta.SSGMemberID))
                    .CommandText = "spDelete_SSGMember"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function
#End Region 'SSG Members

#Region "Station Members"

        ''' <summary>
        ''' Removes one station and sends both its StationID and its Name, so two parameters reach
        ''' spDelete_Station.
        ''' </summary>
        Public Shared Function DeleteStation(ByVal idb As IDbConnection, _
                                ByRef sta As Station) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteStation")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@StationID", sta.StationID))
                    ' sta.Name is bound directly. A Nothing name creates a parameter whose value
                    ' is Nothing rather than DBNull.
                    .Parameters.Add(New SqlParameter("@StationName", sta.Name))
                    .CommandText = "spDelete_Station"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function

        Public Shared Function DeleteStations(ByVal idb As IDbConnection, _
                                ByRef ctlID As Integer) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("DeleteStations")

            Dim dbCmd As New SqlCommand
            Try
                If idb.State = ConnectionState.Closed Then idb.Open()
                dbCmd.CommandTimeout = IMMSCommandTimeout
                With dbCmd
                    .Connection = idb
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ControllerID", ctlID))
                    .CommandText = "spDelete_Stations"
                End With
                dbCmd.CommandType = CommandType.StoredProcedure
                dbCmd.ExecuteNonQuery()
                dbCmd.Dispose()
                Return True

            Catch ex As Exception
                ueh.HandleException(ex, True)
            End Try
        End Function


#End Region 'Station Members
    End Class

End Namespace
