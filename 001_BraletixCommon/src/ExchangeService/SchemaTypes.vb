' The Exchange Web Services schema types that the proxy classes in this folder name and the
' first commit did not hold, declared plainly so that the folder compiles; nothing calls them.
Namespace ExchangeService

    Partial Public Class AddDelegateResponseMessageType
    End Class
    Partial Public Class AddDelegateType
    End Class
    Partial Public Class AttachmentInfoResponseMessageType
    End Class
    Partial Public Class BaseDelegateResponseMessageType
    End Class
    Partial Public Class BaseDelegateType
    End Class
    Partial Public Class BaseFolderIdType
    End Class
    Partial Public Class BaseFolderType
    End Class
    Partial Public Class BaseMoveCopyFolderType
    End Class
    Partial Public Class BaseMoveCopyItemType
    End Class
    Partial Public Class BasePathToElementType
    End Class
    ''' <summary>
    ''' Unknown is the only member, so its value is 0. That is also the default of any field or
    ''' variable of this type, and Enum.Parse of any other name throws.
    ''' </summary>
    Public Enum BodyTypeResponseType
        Unknown
    End Enum
    Partial Public Class CalendarFolderType
    End Class
    Partial Public Class CalendarItemType
    End Class
    Partial Public Class ContactItemType
    End Class
    Partial Public Class ContactsFolderType
    End Class
    Partial Public Class ConvertIdResponseMessageType
    End Class
    Partial Public Class ConvertIdType
    End Class
    Partial Public Class CopyFolderType
    End Class
    Partial Public Class CopyItemType
    End Class
    Partial Public Class CreateAttachmentType
    End Class
    Partial Public Class CreateFolderType
    End Class
    Partial Public Class CreateItemType
    End Class
    Partial Public Class CreateManagedFolderRequestType
    End Class
    ''' <summary>
    ''' With Unknown as the only member, any integer other than 0 cast to this type has no name, and
    ''' its ToString gives the bare digits.
    ''' </summary>
    Public Enum DefaultShapeNamesType
        Unknown
    End Enum
    Partial Public Class DelegateUserResponseMessageType
    End Class
    Partial Public Class DeleteAttachmentResponseMessageType
    End Class
    Partial Public Class DeleteAttachmentType
    End Class
    Partial Public Class DeleteFolderType
    End Class
    Partial Public Class DeleteItemType
    End Class
    Partial Public Class DisconnectPhoneCallResponseMessageType
    End Class
    Partial Public Class DisconnectPhoneCallType
    End Class
    Partial Public Class DistinguishedFolderIdType
    End Class
    Partial Public Class DistributionListType
    End Class
    Partial Public Class ExpandDLResponseMessageType
    End Class
    Partial Public Class ExpandDLType
    End Class
    Partial Public Class FindFolderResponseMessageType
    End Class
    Partial Public Class FindFolderType
    End Class
    Partial Public Class FindItemResponseMessageType
    End Class
    Partial Public Class FindItemType
    End Class
    Partial Public Class FolderChangeDescriptionType
    End Class
    Partial Public Class FolderIdType
    End Class
    Partial Public Class FolderInfoResponseMessageType
    End Class
    Partial Public Class FolderType
    End Class
    Partial Public Class GetAttachmentType
    End Class
    Partial Public Class GetDelegateResponseMessageType
    End Class
    Partial Public Class GetDelegateType
    End Class
    Partial Public Class GetEventsResponseMessageType
    End Class
    Partial Public Class GetEventsType
    End Class
    Partial Public Class GetFolderType
    End Class
    Partial Public Class GetItemType
    End Class
    Partial Public Class GetMailTipsResponseMessageType
    End Class
    Partial Public Class GetMailTipsType
    End Class
    Partial Public Class GetPhoneCallInformationResponseMessageType
    End Class
    Partial Public Class GetPhoneCallInformationType
    End Class
    Partial Public Class GetRoomListsResponseMessageType
    End Class
    Partial Public Class GetRoomsResponseMessageType
    End Class
    Partial Public Class GetServerTimeZonesResponseMessageType
    End Class
    Partial Public Class GetServerTimeZonesType
    End Class
    Partial Public Class GetServiceConfigurationResponseMessageType
    End Class
    Partial Public Class GetSharingFolderResponseMessageType
    End Class
    Partial Public Class GetSharingMetadataResponseMessageType
    End Class
    Partial Public Class GetSharingMetadataType
    End Class
    Partial Public Class GetUserAvailabilityRequestType
    End Class
    Partial Public Class GetUserConfigurationResponseMessageType
    End Class
    Partial Public Class GetUserOofSettingsRequest
    End Class
    ''' <summary>
    ''' Its single member Unknown equals 0, so a newly created value of this type already reads as
    ''' Unknown before anything is assigned to it.
    ''' </summary>
    Public Enum IndexBasePointType
        Unknown
    End Enum
    Partial Public Class ItemChangeDescriptionType
    End Class
    Partial Public Class ItemInfoResponseMessageType
    End Class
    Partial Public Class ItemType
    End Class
    Partial Public Class MailTipsResponseMessageType
    End Class
    ''' <summary>
    ''' Only Unknown is declared, so Enum.IsDefined holds for 0 alone, and Enum.TryParse of any
    ''' other name returns False.
    ''' </summary>
    Public Enum MailboxTypeType
        Unknown
    End Enum
    Partial Public Class MeetingCancellationMessageType
    End Class
    Partial Public Class MeetingMessageType
    End Class
    Partial Public Class MeetingRequestMessageType
    End Class
    Partial Public Class MeetingResponseMessageType
    End Class
    ''' <summary>
    ''' Unknown, the sole member, is 0, so an unassigned value of this type compares equal to
    ''' Unknown.
    ''' </summary>
    Public Enum MessageTrackingDeliveryStatusType
        Unknown
    End Enum
    ''' <summary>
    ''' One member, Unknown, at value 0. Converting any other name to this type through Enum.Parse
    ''' raises an ArgumentException.
    ''' </summary>
    Public Enum MessageTrackingEventDescriptionType
        Unknown
    End Enum
    ''' <summary>
    ''' The type holds just Unknown, whose value is 0, which is also what a field of this type holds
    ''' before it is set.
    ''' </summary>
    Public Enum MessageTrackingReportTemplateType
        Unknown
    End Enum
    Partial Public Class MessageTrackingReportType
    End Class
    ''' <summary>
    ''' Unknown is the only member and has value 0. Other integers cast to this type stay undefined
    ''' and print as numbers.
    ''' </summary>
    Public Enum MessageTrackingScopeType
        Unknown
    End Enum
    Partial Public Class MessageType
    End Class
    Partial Public Class MoveFolderType
    End Class
    Partial Public Class MoveItemType
    End Class
    Partial Public Class PathToExtendedFieldType
    End Class
    Partial Public Class PathToIndexedFieldType
    End Class
    Partial Public Class PathToUnindexedFieldType
    End Class
    Partial Public Class PlayOnPhoneResponseMessageType
    End Class
    Partial Public Class PlayOnPhoneType
    End Class
    Partial Public Class PostItemType
    End Class
    Partial Public Class ProtectionRuleType
    End Class
    Partial Public Class RefreshSharingFolderResponseMessageType
    End Class
    Partial Public Class RemoveDelegateResponseMessageType
    End Class
    Partial Public Class RemoveDelegateType
    End Class
    Partial Public Class ResolveNamesResponseMessageType
    End Class
    Partial Public Class ResolveNamesType
    End Class
    ''' <summary>
    ''' Declares only Unknown, which is 0, so every value of this type that was never assigned
    ''' equals Unknown.
    ''' </summary>
    Public Enum ResponseClassType
        Unknown
    End Enum
    ''' <summary>
    ''' Unknown alone, at 0. Enum.GetValues of this type returns a one-element array.
    ''' </summary>
    Public Enum ResponseCodeType
        Unknown
    End Enum
    Partial Public Class SearchFolderType
    End Class
    Partial Public Class SendItemType
    End Class
    Partial Public Class SendNotificationResponseMessageType
    End Class
    ''' <summary>
    ''' Only Unknown (0) is declared, so parsing any other member name fails and casting any other
    ''' integer yields an unnamed value.
    ''' </summary>
    Public Enum ServiceConfigurationType
        Unknown
    End Enum
    Partial Public Class SetUserOofSettingsRequest
    End Class
    ''' <summary>
    ''' Its single member Unknown equals 0, the value any field or array element of this type starts
    ''' with.
    ''' </summary>
    Public Enum SharingDataType
        Unknown
    End Enum
    Partial Public Class SubscribeResponseMessageType
    End Class
    Partial Public Class SubscribeType
    End Class
    Partial Public Class SyncFolderHierarchyResponseMessageType
    End Class
    Partial Public Class SyncFolderHierarchyType
    End Class
    Partial Public Class SyncFolderItemsResponseMessageType
    End Class
    Partial Public Class SyncFolderItemsType
    End Class
    Partial Public Class TaskType
    End Class
    Partial Public Class TasksFolderType
    End Class
    Partial Public Class UnifiedMessageServiceConfiguration
    End Class
    Partial Public Class UnsubscribeType
    End Class
    Partial Public Class UpdateDelegateResponseMessageType
    End Class
    Partial Public Class UpdateDelegateType
    End Class
    Partial Public Class UpdateFolderType
    End Class
    Partial Public Class UpdateItemResponseMessageType
    End Class
    Partial Public Class UpdateItemType
    End Class
    Partial Public Class UserConfigurationNameType
    End Class
    ''' <summary>
    ''' Unknown, the sole member, is 0, and Enum.GetNames of this type returns just that one name.
    ''' </summary>
    Public Enum UserConfigurationPropertyType
        Unknown
    End Enum
    Partial Public Class UserConfigurationType
    End Class
End Namespace
