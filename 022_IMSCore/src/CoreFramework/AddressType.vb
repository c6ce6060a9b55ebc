' Numbers each kind of addressable item; NotApplicable is -1, the rest 0 to 5.
Namespace CoreFramework
    Public Enum AddressType
        NotApplicable = -1
        Station = 0
        PMV = 1
        Sensor = 2
        ADM = 3
        StationDelay = 4
        CustManDelay = 5
    End Enum
End Namespace
