' Declares one parameterless query that returns a list of EnquirySource entities.
Imports EntityFramework
Public Interface IEnquirySource
    Function GetEnquierySourceList() As List(Of EnquirySource)
End Interface
