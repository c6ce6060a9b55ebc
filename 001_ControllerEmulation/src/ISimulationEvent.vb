''' <summary>
''' Simulation Event Interface.
''' </summary>
''' <remarks></remarks>
Public Interface ISimulationEvent

#Region " Properties "
  ''' <summary>
  ''' <see cref="SIMStatus_e">Simulation status.</see>
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Property SIM_Status() As SIMStatus_e

  ''' <summary>
  ''' Duration in seconds from SIM_StartTime_SEC to SIM_EndTime_SEC.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Property SIM_Duration_Seconds() As Integer

  ''' <summary>
  ''' Simulation time of day that th event ends expressed in seconds after midnight.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Property SIM_EndTime_SAM() As Integer

  ''' <summary>
  ''' Simulation time of day that th event ends expressed in seconds after midnight.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Property SIM_StartTime_SAM() As Integer

  ''' <summary>
  ''' Next time of day that th event ends expressed in seconds after midnight that there is no station conficts.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Property SIM_NextOKStartTime_SAM() As Integer

#End Region

End Interface
