' Stand-in for the enumerations of the RightFax COM API (RFCOMAPILib): only the members that this
' service names. The values are this stand-in's own; they only need to be distinct where the service
' relies on it (see each enum).

''' <summary>What FaxServer.CreateObject makes.</summary>
Public Enum CreateObjectType
    co_User = 1
    otGroup = 2
End Enum

''' <summary>
''' Notification flags of a user or group, combined with Or. The named flags use bits 1, 4, 8 and 32,
''' so the service's CType(18, NotifyType) (bits 2 and 16) differs from each of them and from any
''' combination of them.
''' </summary>
<Flags>
Public Enum NotifyType
    ntDeliveryConfirmation = 1
    ntFaxReceiptConfirmation = 4
    ntFaxSentConfirmation = 8
    nt_SMTPMailRoute = 32
End Enum

''' <summary>A COM-style boolean. [False] and FALSE_VALUE are the same value.</summary>
Public Enum BoolType
    [False] = 0
    FALSE_VALUE = 0
    [True] = 1
End Enum

''' <summary>How a client reaches the fax server. Kept, not used: the stand-in always uses SqlClient.</summary>
Public Enum CommunicationProtocolType
    cpRPC = 1
    cptRMISecureSocket = 2
End Enum

''' <summary>
''' Image format of a user's routed and web client faxes (stored in users.routefmt /
''' users.webclientimageformat). The service writes routefmt=11 for "neither": no member has 11.
''' </summary>
Public Enum UserRouteFormatType
    ufTIFF = 1
    ufPDF = 2
End Enum
