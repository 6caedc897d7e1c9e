''' <summary>
''' A display object that shows one of its DisplayStates, chosen by the value of its WatchTag.
''' </summary>
Public Interface MultistateControlInterface
    Property WatchTag As String
    Property DisplayStates As DisplayStateCollection
End Interface
