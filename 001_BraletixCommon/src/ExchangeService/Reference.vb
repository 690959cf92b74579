' Defines data classes that mirror the XML of a mail server's SOAP web service, so XmlSerializer
' can turn incoming XML into objects and outgoing objects into XML. Every property is a plain
' getter and setter over a private field, so the XML's shape comes entirely from the attributes on
' each class and property. A reply such as SetUserOofSettingsResponse holds a ResponseMessageType,
' and the XmlInclude list on that base lets the serializer map an xsi:type on the wire to the
' matching derived result class. Item identifiers, e-mail addresses, tracking events and service
' configuration sections hang off those results. Optional value-type members come paired with an
' XmlIgnore'd Specified flag, which must be True for the value to be written and which reports
' whether the value was present when read.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ExchangeService

    ''' <summary>
    ''' Because it inherits SoapHeader, this travels in the SOAP header rather than the body.
    ''' XmlRoot names the element MailboxCulture in the types namespace, and IsNullable false means
    ''' a missing instance is not written as a nil element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Xml.Serialization.XmlRootAttribute("MailboxCulture", Namespace:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
    Public Class MailboxCultureType
        Inherits System.Web.Services.Protocols.SoapHeader

        ''' <summary>
        ''' XmlAnyAttribute gathers every attribute on the header element that no property maps, so
        ''' an unexpected attribute is kept rather than dropped and can be written back out
        ''' unchanged.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute

        Private valueField As String

        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlText puts Value inside the element as its text content rather than as a child
        ''' element, and DataType language declares it as an xs:language token such as "en-US".
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute(DataType:="language")>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the outcome of a set-out-of-office call as one ResponseMessage. The property is typed
    ''' to the base class, so a derived result tagged with xsi:type can still land here through the
    ''' base's XmlInclude list. Serializable allows runtime serialization as well as XML, and
    ''' DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages")>  _
    Public Class SetUserOofSettingsResponse

        ''' <summary>
        ''' Stays null until it is assigned or a reply containing a ResponseMessage element is read,
        ''' so check it before reading ResponseClass or ResponseCode.
        ''' </summary>
        Private responseMessageField As ResponseMessageType

        Public Property ResponseMessage() As ResponseMessageType
            Get
                Return Me.responseMessageField
            End Get
            Set
                Me.responseMessageField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Common base for every per-operation result: status text, code, an optional link key, extra
    ''' XML and a class attribute. XmlSerializer refuses to write a subclass through a base-typed
    ''' reference, and cannot map an incoming xsi:type, unless that subclass is listed here, so a
    ''' new derived result class needs its own XmlInclude entry. Derived classes add payload
    ''' elements, which the serializer writes after these inherited ones.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ConvertIdResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ItemInfoResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindItemResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResolveNamesResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetMailTipsResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MailTipsResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PlayOnPhoneResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetPhoneCallInformationResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DisconnectPhoneCallResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ExpandDLResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetServerTimeZonesResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SubscribeResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetEventsResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SendNotificationResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SyncFolderHierarchyResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SyncFolderItemsResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DelegateUserResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetDelegateResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AddDelegateResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RemoveDelegateResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateDelegateResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateItemResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetSharingMetadataResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RefreshSharingFolderResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetSharingFolderResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetUserConfigurationResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetRoomListsResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetRoomsResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetServiceConfigurationResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ServiceConfigurationResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindMessageTrackingReportResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetMessageTrackingReportResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseDelegateResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AttachmentInfoResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteAttachmentResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderInfoResponseMessageType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindFolderResponseMessageType)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResponseMessageType

        ''' <summary>
        ''' Human-readable result text; when null, the element is left out rather than sent empty.
        ''' </summary>
        Private messageTextField As String

        ''' <summary>
        ''' Only meaningful when responseCodeFieldSpecified is True. An unset enum field holds the
        ''' member whose value is zero, so reading it without checking the flag can report a code
        ''' the reply never contained.
        ''' </summary>
        Private responseCodeField As ResponseCodeType

        ''' <summary>
        ''' Backing flag for the Specified pattern. The serializer sets it True when it reads a
        ''' ResponseCode element, and it skips ResponseCode on output while the flag is False.
        ''' </summary>
        Private responseCodeFieldSpecified As Boolean

        ''' <summary>
        ''' Works with descriptiveLinkKeyFieldSpecified the same way. When unset it reads 0, which
        ''' looks exactly like a received 0 unless the flag is checked.
        ''' </summary>
        Private descriptiveLinkKeyField As Integer

        Private descriptiveLinkKeyFieldSpecified As Boolean

        ''' <summary>
        ''' Null unless the reply carried a MessageXml element; when present, its Any array holds
        ''' the raw child elements.
        ''' </summary>
        Private messageXmlField As ResponseMessageTypeMessageXml

        Private responseClassField As ResponseClassType

        Public Property MessageText() As String
            Get
                Return Me.messageTextField
            End Get
            Set
                Me.messageTextField = value
            End Set
        End Property

        Public Property ResponseCode() As ResponseCodeType
            Get
                Return Me.responseCodeField
            End Get
            Set
                Me.responseCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer pairs it with
        ''' ResponseCode purely by name (property name plus Specified), so renaming either one
        ''' silently breaks the pairing and ResponseCode is then written every time.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ResponseCodeSpecified() As Boolean
            Get
                Return Me.responseCodeFieldSpecified
            End Get
            Set
                Me.responseCodeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' For example, setting DescriptiveLinkKey to 5 without also setting
        ''' DescriptiveLinkKeySpecified to True leaves the element out of the request entirely.
        ''' </summary>
        Public Property DescriptiveLinkKey() As Integer
            Get
                Return Me.descriptiveLinkKeyField
            End Get
            Set
                Me.descriptiveLinkKeyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DescriptiveLinkKeySpecified() As Boolean
            Get
                Return Me.descriptiveLinkKeyFieldSpecified
            End Get
            Set
                Me.descriptiveLinkKeyFieldSpecified = value
            End Set
        End Property

        Public Property MessageXml() As ResponseMessageTypeMessageXml
            Get
                Return Me.messageXmlField
            End Get
            Set
                Me.messageXmlField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute on the response element rather than as a child. With no
        ''' Specified partner it is always emitted, and an instance that never set it sends the
        ''' enum's zero member.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ResponseClass() As ResponseClassType
            Get
                Return Me.responseClassField
            End Get
            Set
                Me.responseClassField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' AnonymousType means this class matches an inline schema type with no named xsi type of its
    ''' own, so it appears only nested inside ResponseMessageType.MessageXml.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages")>  _
    Public Class ResponseMessageTypeMessageXml

        ''' <summary>
        ''' XmlAnyElement captures every child of MessageXml as an untyped XmlElement, whatever its
        ''' name or namespace, so callers must inspect LocalName and the inner XML themselves.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement

        <System.Xml.Serialization.XmlAnyElementAttribute()>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Result of fetching one tracking report: the report plus diagnostic and warning strings,
    ''' added to the inherited status members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages")>  _
    Public Class GetMessageTrackingReportResponseMessageType
        Inherits ResponseMessageType

        ''' <summary>
        ''' Null when the reply carried no MessageTrackingReport element, which can happen alongside
        ''' an error ResponseClass.
        ''' </summary>
        Private messageTrackingReportField As MessageTrackingReportType

        Private diagnosticsField() As String

        Private warningsField() As String

        Public Property MessageTrackingReport() As MessageTrackingReportType
            Get
                Return Me.messageTrackingReportField
            End Get
            Set
                Me.messageTrackingReportField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlArrayItem wraps the array in a Diagnostics element whose children are each named
        ''' String and sit in the types namespace, not the messages namespace of this class. A null
        ''' array leaves out the wrapper, while an empty array writes an empty wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("String", Namespace:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property Diagnostics() As String()
            Get
                Return Me.diagnosticsField
            End Get
            Set
                Me.diagnosticsField = value
            End Set
        End Property

        ''' <summary>
        ''' Same layout as Diagnostics: a Warnings wrapper holding String children in the types
        ''' namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("String", Namespace:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property Warnings() As String()
            Get
                Return Me.warningsField
            End Get
            Set
                Me.warningsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete mailbox description used for senders, recipients and tracking events. Its base
    ''' BaseEmailAddressType lists it in XmlInclude, so a base-typed reference can carry it as well.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class EmailAddressType
        Inherits BaseEmailAddressType

        Private nameField As String

        Private emailAddressField As String

        Private routingTypeField As String

        ''' <summary>
        ''' Sent only when mailboxTypeFieldSpecified is True. After a read, a False flag means no
        ''' MailboxType element arrived and this field's value means nothing.
        ''' </summary>
        Private mailboxTypeField As MailboxTypeType

        Private mailboxTypeFieldSpecified As Boolean

        ''' <summary>
        ''' Optional reference to a stored item; null when the address came with no ItemId element.
        ''' </summary>
        Private itemIdField As ItemIdType

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' Any of Name, EmailAddress or RoutingType that is null is left out of the XML rather than
        ''' sent as an empty element.
        ''' </summary>
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
            End Set
        End Property

        Public Property RoutingType() As String
            Get
                Return Me.routingTypeField
            End Get
            Set
                Me.routingTypeField = value
            End Set
        End Property

        Public Property MailboxType() As MailboxTypeType
            Get
                Return Me.mailboxTypeField
            End Get
            Set
                Me.mailboxTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Must be set True by callers who assign MailboxType, or the serializer drops the value
        ''' from the request.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MailboxTypeSpecified() As Boolean
            Get
                Return Me.mailboxTypeFieldSpecified
            End Get
            Set
                Me.mailboxTypeFieldSpecified = value
            End Set
        End Property

        Public Property ItemId() As ItemIdType
            Get
                Return Me.itemIdField
            End Get
            Set
                Me.itemIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Identifies a stored item by Id and ChangeKey, both written as attributes, so the element has
    ''' no child content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class ItemIdType
        Inherits BaseItemIdType

        Private idField As String

        ''' <summary>
        ''' Sent next to Id on the same element; a null value leaves out the ChangeKey attribute.
        ''' </summary>
        Private changeKeyField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ChangeKey() As String
            Get
                Return Me.changeKeyField
            End Get
            Set
                Me.changeKeyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract root of the identifier family. Because it is MustInherit, XmlSerializer cannot
    ''' create it, so an element typed as BaseItemIdType must carry an xsi:type naming one of the
    ''' included subclasses. AttachmentIdType is listed here too, even though it derives through
    ''' RequestAttachmentIdType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ItemIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AttachmentIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RequestAttachmentIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RootItemIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OccurrenceItemIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RecurringMasterItemIdType))>  _
    Public MustInherit Class BaseItemIdType
    End Class

    ''' <summary>
    ''' Identifies an item through an OccurrenceId attribute and a ChangeKey attribute. Unlike
    ''' ItemIdType it has no Id attribute, so the two cannot be swapped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class RecurringMasterItemIdType
        Inherits BaseItemIdType

        Private occurrenceIdField As String

        Private changeKeyField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property OccurrenceId() As String
            Get
                Return Me.occurrenceIdField
            End Get
            Set
                Me.occurrenceIdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ChangeKey() As String
            Get
                Return Me.changeKeyField
            End Get
            Set
                Me.changeKeyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Identifies an item by a RecurringMasterId, a ChangeKey and an integer InstanceIndex, all
    ''' three written as attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class OccurrenceItemIdType
        Inherits BaseItemIdType

        Private recurringMasterIdField As String

        Private changeKeyField As String

        Private instanceIndexField As Integer

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RecurringMasterId() As String
            Get
                Return Me.recurringMasterIdField
            End Get
            Set
                Me.recurringMasterIdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ChangeKey() As String
            Get
                Return Me.changeKeyField
            End Get
            Set
                Me.changeKeyField = value
            End Set
        End Property

        ''' <summary>
        ''' InstanceIndex is a value type with no Specified flag, so it is always written; an
        ''' instance left unset sends 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property InstanceIndex() As Integer
            Get
                Return Me.instanceIndexField
            End Get
            Set
                Me.instanceIndexField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries only the RootItemId and RootItemChangeKey attributes. AttachmentIdType has the same
    ''' pair, but the two classes are separate siblings under BaseItemIdType, so neither can be used
    ''' where the other is expected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class RootItemIdType
        Inherits BaseItemIdType

        Private rootItemIdField As String

        Private rootItemChangeKeyField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RootItemId() As String
            Get
                Return Me.rootItemIdField
            End Get
            Set
                Me.rootItemIdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RootItemChangeKey() As String
            Get
                Return Me.rootItemChangeKeyField
            End Get
            Set
                Me.rootItemChangeKeyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds only an Id attribute and is extended by AttachmentIdType. Its own XmlInclude lets a
    ''' RequestAttachmentIdType-typed reference receive an AttachmentIdType through xsi:type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AttachmentIdType))>  _
    Public Class RequestAttachmentIdType
        Inherits BaseItemIdType

        Private idField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Inherits Id and adds RootItemId and RootItemChangeKey, so one element can carry up to three
    ''' attributes; each one that is null is left off.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class AttachmentIdType
        Inherits RequestAttachmentIdType

        Private rootItemIdField As String

        Private rootItemChangeKeyField As String

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RootItemId() As String
            Get
                Return Me.rootItemIdField
            End Get
            Set
                Me.rootItemIdField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RootItemChangeKey() As String
            Get
                Return Me.rootItemChangeKeyField
            End Get
            Set
                Me.rootItemChangeKeyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Empty base class. Unlike BaseItemIdType it is not MustInherit, so a bare instance serializes
    ''' as an element with no content, and XmlInclude lets EmailAddressType take its place.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EmailAddressType))>  _
    Public Class BaseEmailAddressType
    End Class

    ''' <summary>
    ''' One delivery event for a single recipient: time, recipient, status, description, free-form
    ''' event data, server, internal id and path id. The blind-copy and hidden-recipient booleans
    ''' are optional and use the Specified pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class RecipientTrackingEventType

        Private dateField As Date

        Private recipientField As EmailAddressType

        Private deliveryStatusField As MessageTrackingDeliveryStatusType

        Private eventDescriptionField As MessageTrackingEventDescriptionType

        Private eventDataField() As String

        Private serverField As String

        Private internalIdField As String

        Private bccRecipientField As Boolean

        Private bccRecipientFieldSpecified As Boolean

        Private hiddenRecipientField As Boolean

        Private hiddenRecipientFieldSpecified As Boolean

        Private uniquePathIdField As String

        ''' <summary>
        ''' Date is a Visual Basic keyword, so the brackets are required; the element is still named
        ''' Date. With no Specified partner it is always written, and an unset value goes out as
        ''' Date.MinValue.
        ''' </summary>
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
            End Set
        End Property

        Public Property Recipient() As EmailAddressType
            Get
                Return Me.recipientField
            End Get
            Set
                Me.recipientField = value
            End Set
        End Property

        Public Property DeliveryStatus() As MessageTrackingDeliveryStatusType
            Get
                Return Me.deliveryStatusField
            End Get
            Set
                Me.deliveryStatusField = value
            End Set
        End Property

        Public Property EventDescription() As MessageTrackingEventDescriptionType
            Get
                Return Me.eventDescriptionField
            End Get
            Set
                Me.eventDescriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapped in an EventData element with String items. No namespace is given here, unlike
        ''' Diagnostics, so the items share the wrapper's types namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("String", IsNullable:=false)>  _
        Public Property EventData() As String()
            Get
                Return Me.eventDataField
            End Get
            Set
                Me.eventDataField = value
            End Set
        End Property

        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set
                Me.serverField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a String but declared nonNegativeInteger, so digits such as "12345" pass through
        ''' unchanged whatever their length. Callers must parse the value themselves before doing
        ''' arithmetic.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger")>  _
        Public Property InternalId() As String
            Get
                Return Me.internalIdField
            End Get
            Set
                Me.internalIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted only when BccRecipientSpecified is True. After a read, a False flag means the
        ''' reply said nothing, which is not the same as an explicit False.
        ''' </summary>
        Public Property BccRecipient() As Boolean
            Get
                Return Me.bccRecipientField
            End Get
            Set
                Me.bccRecipientField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property BccRecipientSpecified() As Boolean
            Get
                Return Me.bccRecipientFieldSpecified
            End Get
            Set
                Me.bccRecipientFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same rule as BccRecipient, using HiddenRecipientSpecified as the presence
        ''' flag.
        ''' </summary>
        Public Property HiddenRecipient() As Boolean
            Get
                Return Me.hiddenRecipientField
            End Get
            Set
                Me.hiddenRecipientField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property HiddenRecipientSpecified() As Boolean
            Get
                Return Me.hiddenRecipientFieldSpecified
            End Get
            Set
                Me.hiddenRecipientFieldSpecified = value
            End Set
        End Property

        Public Property UniquePathId() As String
            Get
                Return Me.uniquePathIdField
            End Get
            Set
                Me.uniquePathIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Result of a tracking search: the inherited status members plus Diagnostics strings and an
    ''' array of matching messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages")>  _
    Public Class FindMessageTrackingReportResponseMessageType
        Inherits ResponseMessageType

        Private diagnosticsField() As String

        Private messageTrackingSearchResultsField() As FindMessageTrackingSearchResultType

        <System.Xml.Serialization.XmlArrayItemAttribute("String", Namespace:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property Diagnostics() As String()
            Get
                Return Me.diagnosticsField
            End Get
            Set
                Me.diagnosticsField = value
            End Set
        End Property

        ''' <summary>
        ''' Each match is a MessageTrackingSearchResult element in the types namespace inside a
        ''' MessageTrackingSearchResults wrapper. With no wrapper the array stays null, so treat
        ''' null the same as no results.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("MessageTrackingSearchResult", Namespace:="http://schemas.microsoft.com/exchange/services/2006/types", IsNullable:=false)>  _
        Public Property MessageTrackingSearchResults() As FindMessageTrackingSearchResultType()
            Get
                Return Me.messageTrackingSearchResultsField
            End Get
            Set
                Me.messageTrackingSearchResultsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Summary of one matching message: subject, actual and purported sender, recipients, submit
    ''' time, report id and previous hop server.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class FindMessageTrackingSearchResultType

        Private subjectField As String

        Private senderField As EmailAddressType

        Private purportedSenderField As EmailAddressType

        Private recipientsField() As EmailAddressType

        Private submittedTimeField As Date

        Private messageTrackingReportIdField As String

        Private previousHopServerField As String

        Public Property Subject() As String
            Get
                Return Me.subjectField
            End Get
            Set
                Me.subjectField = value
            End Set
        End Property

        Public Property Sender() As EmailAddressType
            Get
                Return Me.senderField
            End Get
            Set
                Me.senderField = value
            End Set
        End Property

        Public Property PurportedSender() As EmailAddressType
            Get
                Return Me.purportedSenderField
            End Get
            Set
                Me.purportedSenderField = value
            End Set
        End Property

        ''' <summary>
        ''' Recipients are written as Mailbox elements inside a Recipients wrapper, each one an
        ''' EmailAddressType.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Mailbox", IsNullable:=false)>  _
        Public Property Recipients() As EmailAddressType()
            Get
                Return Me.recipientsField
            End Get
            Set
                Me.recipientsField = value
            End Set
        End Property

        ''' <summary>
        ''' No Specified flag, so SubmittedTime is always serialized; when unset it goes out as
        ''' Date.MinValue.
        ''' </summary>
        Public Property SubmittedTime() As Date
            Get
                Return Me.submittedTimeField
            End Get
            Set
                Me.submittedTimeField = value
            End Set
        End Property

        ''' <summary>
        ''' A null report id is left out of the XML; nothing in this class checks that the id is
        ''' present.
        ''' </summary>
        Public Property MessageTrackingReportId() As String
            Get
                Return Me.messageTrackingReportIdField
            End Get
            Set
                Me.messageTrackingReportIdField = value
            End Set
        End Property

        Public Property PreviousHopServer() As String
            Get
                Return Me.previousHopServerField
            End Get
            Set
                Me.previousHopServerField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds up to three configuration sections, each one null when the reply left it out. The
    ''' properties are typed to the concrete subclasses, so these sections need no xsi:type here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages")>  _
    Public Class ServiceConfigurationResponseMessageType
        Inherits ResponseMessageType

        Private mailTipsConfigurationField As MailTipsServiceConfiguration

        Private unifiedMessagingConfigurationField As UnifiedMessageServiceConfiguration

        Private protectionRulesConfigurationField As ProtectionRulesServiceConfiguration

        Public Property MailTipsConfiguration() As MailTipsServiceConfiguration
            Get
                Return Me.mailTipsConfigurationField
            End Get
            Set
                Me.mailTipsConfigurationField = value
            End Set
        End Property

        Public Property UnifiedMessagingConfiguration() As UnifiedMessageServiceConfiguration
            Get
                Return Me.unifiedMessagingConfigurationField
            End Get
            Set
                Me.unifiedMessagingConfigurationField = value
            End Set
        End Property

        Public Property ProtectionRulesConfiguration() As ProtectionRulesServiceConfiguration
            Get
                Return Me.protectionRulesConfigurationField
            End Get
            Set
                Me.protectionRulesConfigurationField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Mail tips settings. None of the three integers or two booleans has a Specified flag, so each
    ''' is always written, and an unset one reads 0 or False, which looks the same as an explicit
    ''' value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class MailTipsServiceConfiguration
        Inherits ServiceConfiguration

        Private mailTipsEnabledField As Boolean

        ''' <summary>
        ''' For example, a MaxRecipientsPerGetMailTipsRequest of 0 may come from a
        ''' default-constructed instance rather than from a real limit.
        ''' </summary>
        Private maxRecipientsPerGetMailTipsRequestField As Integer

        Private maxMessageSizeField As Integer

        Private largeAudienceThresholdField As Integer

        Private showExternalRecipientCountField As Boolean

        Private internalDomainsField() As SmtpDomain

        Public Property MailTipsEnabled() As Boolean
            Get
                Return Me.mailTipsEnabledField
            End Get
            Set
                Me.mailTipsEnabledField = value
            End Set
        End Property

        Public Property MaxRecipientsPerGetMailTipsRequest() As Integer
            Get
                Return Me.maxRecipientsPerGetMailTipsRequestField
            End Get
            Set
                Me.maxRecipientsPerGetMailTipsRequestField = value
            End Set
        End Property

        Public Property MaxMessageSize() As Integer
            Get
                Return Me.maxMessageSizeField
            End Get
            Set
                Me.maxMessageSizeField = value
            End Set
        End Property

        Public Property LargeAudienceThreshold() As Integer
            Get
                Return Me.largeAudienceThresholdField
            End Get
            Set
                Me.largeAudienceThresholdField = value
            End Set
        End Property

        Public Property ShowExternalRecipientCount() As Boolean
            Get
                Return Me.showExternalRecipientCountField
            End Get
            Set
                Me.showExternalRecipientCountField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a wrapper of Domain elements, each an SmtpDomain; a null array leaves out the
        ''' wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Domain", IsNullable:=false)>  _
        Public Property InternalDomains() As SmtpDomain()
            Get
                Return Me.internalDomainsField
            End Get
            Set
                Me.internalDomainsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A domain name with an optional subdomain flag, both as attributes. With
    ''' IncludeSubdomainsSpecified False, an instance named "example.com" serializes as an element
    ''' carrying only the Name attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class SmtpDomain

        Private nameField As String

        Private includeSubdomainsField As Boolean

        Private includeSubdomainsFieldSpecified As Boolean

        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' Read this only after checking IncludeSubdomainsSpecified; otherwise an absent attribute
        ''' looks like False.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property IncludeSubdomains() As Boolean
            Get
                Return Me.includeSubdomainsField
            End Get
            Set
                Me.includeSubdomainsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IncludeSubdomainsSpecified() As Boolean
            Get
                Return Me.includeSubdomainsFieldSpecified
            End Get
            Set
                Me.includeSubdomainsFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Empty, non-abstract base for the configuration sections. Its XmlInclude list lets a
    ''' ServiceConfiguration-typed reference carry any of the three listed subclasses.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MailTipsServiceConfiguration)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UnifiedMessageServiceConfiguration)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ProtectionRulesServiceConfiguration))>  _
    Public Class ServiceConfiguration
    End Class

    ''' <summary>
    ''' Protection rule settings: a Rules list, a Domain list and a RefreshInterval attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types")>  _
    Public Class ProtectionRulesServiceConfiguration
        Inherits ServiceConfiguration

        Private rulesField() As ProtectionRuleType

        Private internalDomainsField() As SmtpDomain

        Private refreshIntervalField As Integer

        ''' <summary>
        ''' Written as a Rules wrapper with one Rule element per entry; a null array leaves out the
        ''' wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Rule", IsNullable:=false)>  _
        Public Property Rules() As ProtectionRuleType()
            Get
                Return Me.rulesField
            End Get
            Set
                Me.rulesField = value
            End Set
        End Property

        ''' <summary>
        ''' Same Domain-item layout as MailTipsServiceConfiguration.InternalDomains, but a separate
        ''' array, so the two configurations can list different domains.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Domain", IsNullable:=false)>  _
        Public Property InternalDomains() As SmtpDomain()
            Get
                Return Me.internalDomainsField
            End Get
            Set
                Me.internalDomainsField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute on the configuration element, and always written because it has
        ''' no Specified partner; an unset instance sends 0.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RefreshInterval() As Integer
            Get
                Return Me.refreshIntervalField
            End Get
            Set
                Me.refreshIntervalField = value
            End Set
        End Property
    End Class
End Namespace
