' Declares one parameterless query that returns a typed list of Broker entities.
Imports EntityFramework
Public Interface IBroker
    Function GetBrokerList() As List(Of Broker)
End Interface
