' Wraps an array of per-program sensor actions, which is Nothing until allocated.
Namespace AccCoreFramework
	Public Structure structSensorOperation
        Public SensorAction() As structSensorAction
    End Structure

End Namespace
