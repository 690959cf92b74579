' Defines the classes that XmlSerializer maps to and from the Exchange Web Services SOAP schema:
' folder and item change descriptions, item and folder response shapes, four paging views, and a
' set of request messages that derive from BaseRequestType. Each class is a property bag whose
' private field is read and written only through its matching property, so what matters here is
' the serialization attributes. Polymorphic members use XmlElement or XmlArrayItem attributes that
' bind one element name to each runtime type, and abstract bases list their subclasses with
' XmlInclude so the serializer can handle them where the base is declared. Optional value-type
' members come paired with an XmlIgnore'd Specified flag that must be True for the value to be
' written. Shared shapes and views go to the types namespace and requests to the messages
' namespace.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ExchangeService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class AppendToFolderFieldType
        Inherits FolderChangeDescriptionType
        
        ''' <summary>
        ''' Holds the folder object whose properties carry the value to append. The element written
        ''' (CalendarFolder, TasksFolder, SearchFolder, Folder or ContactsFolder) is chosen by the
        ''' exact runtime type of this object, and on reading the element name picks the type to
        ''' create. An object of any type not among those five has no element name and cannot be
        ''' written.
        ''' </summary>
        Private item1Field As BaseFolderType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("CalendarFolder", GetType(CalendarFolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("TasksFolder", GetType(TasksFolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("SearchFolder", GetType(SearchFolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("Folder", GetType(FolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("ContactsFolder", GetType(ContactsFolderType))>  _
        Public Property Item1() As BaseFolderType
            Get
                ' Returns the stored reference, so changes made through it alter this change
                ' description directly; Nothing here means no folder element is written at all.
                Return Me.item1Field
            End Get
            Set
                ' No type check happens on assignment; an object of an unmapped type is accepted
                ' here and only fails when the change is serialized.
                Me.item1Field = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Identifies the property to be deleted from a folder.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class DeleteFolderFieldType
        Inherits FolderChangeDescriptionType
    End Class
    
    '''<summary>
    '''Specifies the type of operation to be applied to a folder property.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SetFolderFieldType
        Inherits FolderChangeDescriptionType
        
        ''' <summary>
        ''' Carries the folder object holding the new value for the field named by the inherited
        ''' change description. It uses the same five element names as
        ''' AppendToFolderFieldType.Item1, listed in another order; the name each type maps to does
        ''' not depend on that order.
        ''' </summary>
        Private item1Field As BaseFolderType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("SearchFolder", GetType(SearchFolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("CalendarFolder", GetType(CalendarFolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("TasksFolder", GetType(TasksFolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("Folder", GetType(FolderType)),  _
         System.Xml.Serialization.XmlElementAttribute("ContactsFolder", GetType(ContactsFolderType))>  _
        Public Property Item1() As BaseFolderType
            Get
                ' Nothing leaves the folder element out of the SetFolderField element.
                Return Me.item1Field
            End Get
            Set
                Me.item1Field = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Identifies the property to be deleted from an item.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class DeleteItemFieldType
        Inherits ItemChangeDescriptionType
    End Class
    
    '''<summary>
    '''Specifies the property to be changed and the changed value.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class SetItemFieldType
        Inherits ItemChangeDescriptionType
        
        ''' <summary>
        ''' Holds the item carrying the new property value. Eleven element names map to eleven
        ''' types, and the serializer matches the exact runtime type: a MessageType object is
        ''' written as Message and a plain ItemType object as Item, never the other way round. An
        ''' object of a type outside the list cannot be written.
        ''' </summary>
        Private item1Field As ItemType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("MeetingResponse", GetType(MeetingResponseMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("Task", GetType(TaskType)),  _
         System.Xml.Serialization.XmlElementAttribute("PostItem", GetType(PostItemType)),  _
         System.Xml.Serialization.XmlElementAttribute("Message", GetType(MessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("Item", GetType(ItemType)),  _
         System.Xml.Serialization.XmlElementAttribute("MeetingRequest", GetType(MeetingRequestMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("MeetingMessage", GetType(MeetingMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("MeetingCancellation", GetType(MeetingCancellationMessageType)),  _
         System.Xml.Serialization.XmlElementAttribute("Contact", GetType(ContactItemType)),  _
         System.Xml.Serialization.XmlElementAttribute("DistributionList", GetType(DistributionListType)),  _
         System.Xml.Serialization.XmlElementAttribute("CalendarItem", GetType(CalendarItemType))>  _
        Public Property Item1() As ItemType
            Get
                ' Returns the stored reference without copying, so edits through it change what
                ' this SetItemField will send.
                Return Me.item1Field
            End Get
            Set
                ' Assigning Nothing makes the serializer leave the item element out entirely.
                Me.item1Field = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Specifies properties to return with items.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ItemResponseShapeType
        
        ''' <summary>
        ''' BaseShape is an enum value with no Specified companion, so it is always written; a shape
        ''' that nobody set still sends the enum's default value rather than omitting the element.
        ''' </summary>
        Private baseShapeField As DefaultShapeNamesType
        
        ''' <summary>
        ''' Reaches the XML only while includeMimeContentFieldSpecified is True. Example: setting
        ''' IncludeMimeContent = True alone sends nothing; setting IncludeMimeContentSpecified =
        ''' True as well produces an IncludeMimeContent element containing true.
        ''' </summary>
        Private includeMimeContentField As Boolean
        
        ''' <summary>
        ''' The serializer sets this to True when it reads an IncludeMimeContent element, so after
        ''' deserialization it tells a value that was received apart from a False that is only the
        ''' default.
        ''' </summary>
        Private includeMimeContentFieldSpecified As Boolean
        
        ''' <summary>
        ''' Optional like IncludeMimeContent: the chosen body type is written only when
        ''' bodyTypeFieldSpecified is True.
        ''' </summary>
        Private bodyTypeField As BodyTypeResponseType
        
        ''' <summary>
        ''' Companion flag for BodyType; leaving it False omits the element even if BodyType was
        ''' assigned.
        ''' </summary>
        Private bodyTypeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Optional Boolean with the same Specified pairing; False with the flag set is written
        ''' explicitly as false, which differs from leaving the element out.
        ''' </summary>
        Private filterHtmlContentField As Boolean
        
        ''' <summary>
        ''' Companion flag for FilterHtmlContent, set by the serializer on read when the element is
        ''' present.
        ''' </summary>
        Private filterHtmlContentFieldSpecified As Boolean
        
        ''' <summary>
        ''' Serialized inside an AdditionalProperties wrapper, each entry named by its runtime type:
        ''' PathToUnindexedFieldType as FieldURI, PathToIndexedFieldType as IndexedFieldURI,
        ''' PathToExtendedFieldType as ExtendedFieldURI, while the Path item has no type and so
        ''' applies to the declared BasePathToElementType. Example: an array holding one unindexed
        ''' and one extended path yields a FieldURI child followed by an ExtendedFieldURI child, in
        ''' array order.
        ''' </summary>
        Private additionalPropertiesField() As BasePathToElementType
        
        '''<remarks/>
        Public Property BaseShape() As DefaultShapeNamesType
            Get
                Return Me.baseShapeField
            End Get
            Set
                Me.baseShapeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IncludeMimeContent() As Boolean
            Get
                Return Me.includeMimeContentField
            End Get
            Set
                Me.includeMimeContentField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property IncludeMimeContentSpecified() As Boolean
            Get
                ' XmlIgnore keeps this flag out of the XML itself; the serializer still finds and
                ' consults it through the PropertyName plus Specified naming convention.
                Return Me.includeMimeContentFieldSpecified
            End Get
            Set
                Me.includeMimeContentFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property BodyType() As BodyTypeResponseType
            Get
                Return Me.bodyTypeField
            End Get
            Set
                Me.bodyTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property BodyTypeSpecified() As Boolean
            Get
                Return Me.bodyTypeFieldSpecified
            End Get
            Set
                Me.bodyTypeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FilterHtmlContent() As Boolean
            Get
                Return Me.filterHtmlContentField
            End Get
            Set
                Me.filterHtmlContentField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property FilterHtmlContentSpecified() As Boolean
            Get
                Return Me.filterHtmlContentFieldSpecified
            End Get
            Set
                Me.filterHtmlContentFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("Path", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("ExtendedFieldURI", GetType(PathToExtendedFieldType), IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("IndexedFieldURI", GetType(PathToIndexedFieldType), IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("FieldURI", GetType(PathToUnindexedFieldType), IsNullable:=false)>  _
        Public Property AdditionalProperties() As BasePathToElementType()
            Get
                ' Nothing leaves the AdditionalProperties wrapper out, while an empty array writes
                ' an empty wrapper element.
                Return Me.additionalPropertiesField
            End Get
            Set
                Me.additionalPropertiesField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents a folder change.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class FolderChangeType
        
        ''' <summary>
        ''' Identifies the folder being changed; a DistinguishedFolderIdType is written as
        ''' DistinguishedFolderId and a FolderIdType as FolderId, chosen by runtime type.
        ''' </summary>
        Private itemField As BaseFolderIdType
        
        ''' <summary>
        ''' Ordered list of changes inside an Updates wrapper, each named by runtime type. Example:
        ''' an array {SetFolderFieldType, DeleteFolderFieldType} becomes an Updates element holding
        ''' a SetFolderField child then a DeleteFolderField child; array order is kept, and an entry
        ''' of any other FolderChangeDescriptionType subclass cannot be written.
        ''' </summary>
        Private updatesField() As FolderChangeDescriptionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("DistinguishedFolderId", GetType(DistinguishedFolderIdType)),  _
         System.Xml.Serialization.XmlElementAttribute("FolderId", GetType(FolderIdType))>  _
        Public Property Item() As BaseFolderIdType
            Get
                ' Returns whichever identifier subclass was stored; callers must test its runtime
                ' type to know which form the change targets.
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("DeleteFolderField", GetType(DeleteFolderFieldType), IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("AppendToFolderField", GetType(AppendToFolderFieldType), IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("SetFolderField", GetType(SetFolderFieldType), IsNullable:=false)>  _
        Public Property Updates() As FolderChangeDescriptionType()
            Get
                ' Returns the array itself, not a copy, so replacing an element in it changes the
                ' pending update list.
                Return Me.updatesField
            End Get
            Set
                Me.updatesField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents the base paging structure used in Find operations.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(IndexedPageViewType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CalendarViewType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FractionalPageViewType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ContactsViewType)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public MustInherit Class BasePagingType
        
        ''' <summary>
        ''' The class is MustInherit, so a concrete view (indexed, fractional, calendar or contacts)
        ''' is always what is assigned; its XmlInclude list lets the serializer write and read those
        ''' four where a member is declared as BasePagingType. This value is written as a
        ''' MaxEntriesReturned attribute on whichever view element carries it.
        ''' </summary>
        Private maxEntriesReturnedField As Integer
        
        ''' <summary>
        ''' Example: MaxEntriesReturned = 50 with this flag left False emits no attribute; with the
        ''' flag True the view element carries MaxEntriesReturned="50".
        ''' </summary>
        Private maxEntriesReturnedFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property MaxEntriesReturned() As Integer
            Get
                ' Shared by all four views through inheritance, so the limit is set the same way
                ' whichever subclass is used.
                Return Me.maxEntriesReturnedField
            End Get
            Set
                Me.maxEntriesReturnedField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property MaxEntriesReturnedSpecified() As Boolean
            Get
                Return Me.maxEntriesReturnedFieldSpecified
            End Get
            Set
                Me.maxEntriesReturnedFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ContactsViewType
        Inherits BasePagingType
        
        ''' <summary>
        ''' String attributes need no Specified flag: a Nothing value simply omits the InitialName
        ''' attribute from the view element.
        ''' </summary>
        Private initialNameField As String
        
        ''' <summary>
        ''' Serialized the same way as InitialName; the two are independent, so either may be set
        ''' without the other.
        ''' </summary>
        Private finalNameField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property InitialName() As String
            Get
                ' Returns the raw stored string with no trimming or checking.
                Return Me.initialNameField
            End Get
            Set
                Me.initialNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property FinalName() As String
            Get
                Return Me.finalNameField
            End Get
            Set
                Me.finalNameField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents paging information that the server uses to page search results in the
    '''FindItem and GetItem operations.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CalendarViewType
        Inherits BasePagingType
        
        ''' <summary>
        ''' StartDate and EndDate have no Specified flags, so both attributes are always written,
        ''' even when never assigned, in which case Date's default value is sent. The Kind of the
        ''' assigned Date decides how the serializer writes the time zone: Utc adds Z, Local adds
        ''' the machine's offset, Unspecified adds none.
        ''' </summary>
        Private startDateField As Date
        
        ''' <summary>
        ''' Nothing here checks that EndDate falls after StartDate; both are stored and written as
        ''' given.
        ''' </summary>
        Private endDateField As Date
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property StartDate() As Date
            Get
                Return Me.startDateField
            End Get
            Set
                ' Stores the Date as passed, Kind included, so converting to the wanted Kind must
                ' happen before assignment.
                Me.startDateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property EndDate() As Date
            Get
                Return Me.endDateField
            End Get
            Set
                Me.endDateField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents paging information that the server uses to page search results in the
    '''FindFolder operations.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class FractionalPageViewType
        Inherits BasePagingType
        
        ''' <summary>
        ''' Numerator and Denominator are plain Integer attributes that are always written, so an
        ''' unset view sends 0 for both. Example: Numerator = 1 and Denominator = 4 write
        ''' Numerator="1" Denominator="4"; no check here keeps Denominator nonzero or Numerator
        ''' within it.
        ''' </summary>
        Private numeratorField As Integer
        
        ''' <summary>
        ''' Always written alongside Numerator; there is no way to send one attribute without the
        ''' other.
        ''' </summary>
        Private denominatorField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Numerator() As Integer
            Get
                Return Me.numeratorField
            End Get
            Set
                Me.numeratorField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Denominator() As Integer
            Get
                Return Me.denominatorField
            End Get
            Set
                Me.denominatorField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents indexed page view paging.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class IndexedPageViewType
        Inherits BasePagingType
        
        ''' <summary>
        ''' Offset is always written as an attribute, defaulting to 0, and is not range-checked;
        ''' negative values pass through unchanged.
        ''' </summary>
        Private offsetField As Integer
        
        ''' <summary>
        ''' BasePoint is an enum with no Specified flag, so it is always written; an unassigned view
        ''' sends the enum's default value.
        ''' </summary>
        Private basePointField As IndexBasePointType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Offset() As Integer
            Get
                Return Me.offsetField
            End Get
            Set
                Me.offsetField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property BasePoint() As IndexBasePointType
            Get
                Return Me.basePointField
            End Get
            Set
                Me.basePointField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Specifies information about properties to return with folders.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/types"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class FolderResponseShapeType
        
        ''' <summary>
        ''' BaseShape is always written, as in ItemResponseShapeType, because it has no Specified
        ''' companion.
        ''' </summary>
        Private baseShapeField As DefaultShapeNamesType
        
        ''' <summary>
        ''' Uses the same four element names as ItemResponseShapeType.AdditionalProperties, listed
        ''' in another order that does not change which name each path type receives.
        ''' </summary>
        Private additionalPropertiesField() As BasePathToElementType
        
        '''<remarks/>
        Public Property BaseShape() As DefaultShapeNamesType
            Get
                Return Me.baseShapeField
            End Get
            Set
                Me.baseShapeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("FieldURI", GetType(PathToUnindexedFieldType), IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Path", IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("IndexedFieldURI", GetType(PathToIndexedFieldType), IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayItemAttribute("ExtendedFieldURI", GetType(PathToExtendedFieldType), IsNullable:=false)>  _
        Public Property AdditionalProperties() As BasePathToElementType()
            Get
                ' Returns the stored array reference; Nothing omits the wrapper, an empty array
                ' writes an empty one.
                Return Me.additionalPropertiesField
            End Get
            Set
                Me.additionalPropertiesField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Use the base request type to derive request types for calls to the Exchange
    '''Service.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateManagedFolderRequestType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateUserConfigurationType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SetUserOofSettingsRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ConvertIdType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetEventsType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SubscribeType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MoveFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CopyFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseMoveCopyFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MoveItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CopyItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseMoveCopyItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SendItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindItemType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreateAttachmentType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteAttachmentType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetAttachmentType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResolveNamesType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetMailTipsType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PlayOnPhoneType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetPhoneCallInformationType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DisconnectPhoneCallType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ExpandDLType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetServerTimeZonesType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetSharingFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UnsubscribeType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SyncFolderHierarchyType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SyncFolderItemsType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetUserAvailabilityRequestType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetUserOofSettingsRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetDelegateType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AddDelegateType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RemoveDelegateType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateDelegateType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BaseDelegateType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetSharingMetadataType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RefreshSharingFolderType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FindMessageTrackingReportRequestType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteUserConfigurationType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetUserConfigurationType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdateUserConfigurationType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetRoomListsType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetRoomsType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetServiceConfigurationType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetMessageTrackingReportRequestType)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public MustInherit Class BaseRequestType
    End Class
    
    '''<summary>
    '''Represents a GetMessageTrackingReport request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetMessageTrackingReportRequestType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Like each request class here, this derives from BaseRequestType, whose XmlInclude list
        ''' names it so the serializer recognises it where a BaseRequestType is declared; a new
        ''' request subclass needs its own XmlInclude entry on that base. Scope has no Specified
        ''' companion and is therefore always written.
        ''' </summary>
        Private scopeField As MessageTrackingScopeType
        
        Private reportTemplateField As MessageTrackingReportTemplateType
        
        ''' <summary>
        ''' Optional reference; Nothing omits the RecipientFilter element.
        ''' </summary>
        Private recipientFilterField As EmailAddressType
        
        ''' <summary>
        ''' Carried as a plain string element; Nothing omits it, and its content is sent exactly as
        ''' assigned.
        ''' </summary>
        Private messageTrackingReportIdField As String
        
        ''' <summary>
        ''' Written only when returnQueueEventsFieldSpecified is True. Example: ReturnQueueEvents =
        ''' False with the flag True sends an explicit false element; with the flag False no element
        ''' is sent.
        ''' </summary>
        Private returnQueueEventsField As Boolean
        
        ''' <summary>
        ''' Companion flag for ReturnQueueEvents, set by the serializer on read when the element is
        ''' present.
        ''' </summary>
        Private returnQueueEventsFieldSpecified As Boolean
        
        ''' <summary>
        ''' Free-form string with no validation here; Nothing omits the element.
        ''' </summary>
        Private diagnosticsLevelField As String
        
        '''<remarks/>
        Public Property Scope() As MessageTrackingScopeType
            Get
                Return Me.scopeField
            End Get
            Set
                Me.scopeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReportTemplate() As MessageTrackingReportTemplateType
            Get
                Return Me.reportTemplateField
            End Get
            Set
                Me.reportTemplateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RecipientFilter() As EmailAddressType
            Get
                Return Me.recipientFilterField
            End Get
            Set
                Me.recipientFilterField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageTrackingReportId() As String
            Get
                Return Me.messageTrackingReportIdField
            End Get
            Set
                Me.messageTrackingReportIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReturnQueueEvents() As Boolean
            Get
                Return Me.returnQueueEventsField
            End Get
            Set
                Me.returnQueueEventsField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property ReturnQueueEventsSpecified() As Boolean
            Get
                Return Me.returnQueueEventsFieldSpecified
            End Get
            Set
                Me.returnQueueEventsFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DiagnosticsLevel() As String
            Get
                Return Me.diagnosticsLevelField
            End Get
            Set
                Me.diagnosticsLevelField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents a FindMessageTrackingReport request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class FindMessageTrackingReportRequestType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Scope is always written, as in the Get request. The serializer normally emits these
        ''' elements in the order the properties are declared, so reordering the properties can
        ''' change the element order in the request.
        ''' </summary>
        Private scopeField As MessageTrackingScopeType
        
        ''' <summary>
        ''' Optional string; Nothing omits the Domain element.
        ''' </summary>
        Private domainField As String
        
        ''' <summary>
        ''' Sender, PurportedSender and Recipient are independent EmailAddressType references; each
        ''' is omitted when Nothing, so any combination may be sent.
        ''' </summary>
        Private senderField As EmailAddressType
        
        Private purportedSenderField As EmailAddressType
        
        Private recipientField As EmailAddressType
        
        Private subjectField As String
        
        ''' <summary>
        ''' Written only while startDateTimeFieldSpecified is True. Example: assigning StartDateTime
        ''' alone sends no start bound; setting StartDateTimeSpecified = True as well adds the
        ''' element, its time zone form following the Date's Kind.
        ''' </summary>
        Private startDateTimeField As Date
        
        ''' <summary>
        ''' Set to True by the serializer when a StartDateTime element is read.
        ''' </summary>
        Private startDateTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Paired with endDateTimeFieldSpecified exactly as the start time is; nothing here checks
        ''' the end against the start.
        ''' </summary>
        Private endDateTimeField As Date
        
        ''' <summary>
        ''' Companion flag for EndDateTime; leaving it False omits the element even if a value was
        ''' assigned.
        ''' </summary>
        Private endDateTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Optional string; Nothing omits the MessageId element.
        ''' </summary>
        Private messageIdField As String
        
        ''' <summary>
        ''' Optional reference; Nothing omits the element.
        ''' </summary>
        Private federatedDeliveryMailboxField As EmailAddressType
        
        ''' <summary>
        ''' Free-form string, sent unchanged when set and omitted when Nothing.
        ''' </summary>
        Private diagnosticsLevelField As String
        
        '''<remarks/>
        Public Property Scope() As MessageTrackingScopeType
            Get
                Return Me.scopeField
            End Get
            Set
                Me.scopeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Domain() As String
            Get
                Return Me.domainField
            End Get
            Set
                Me.domainField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Sender() As EmailAddressType
            Get
                Return Me.senderField
            End Get
            Set
                Me.senderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PurportedSender() As EmailAddressType
            Get
                Return Me.purportedSenderField
            End Get
            Set
                Me.purportedSenderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Recipient() As EmailAddressType
            Get
                Return Me.recipientField
            End Get
            Set
                Me.recipientField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Subject() As String
            Get
                Return Me.subjectField
            End Get
            Set
                Me.subjectField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property StartDateTime() As Date
            Get
                Return Me.startDateTimeField
            End Get
            Set
                Me.startDateTimeField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property StartDateTimeSpecified() As Boolean
            Get
                Return Me.startDateTimeFieldSpecified
            End Get
            Set
                Me.startDateTimeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EndDateTime() As Date
            Get
                Return Me.endDateTimeField
            End Get
            Set
                Me.endDateTimeField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property EndDateTimeSpecified() As Boolean
            Get
                Return Me.endDateTimeFieldSpecified
            End Get
            Set
                Me.endDateTimeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageId() As String
            Get
                Return Me.messageIdField
            End Get
            Set
                Me.messageIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FederatedDeliveryMailbox() As EmailAddressType
            Get
                Return Me.federatedDeliveryMailboxField
            End Get
            Set
                Me.federatedDeliveryMailboxField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DiagnosticsLevel() As String
            Get
                Return Me.diagnosticsLevelField
            End Get
            Set
                Me.diagnosticsLevelField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents the GetServiceConfiguration request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetServiceConfigurationType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Optional reference; Nothing omits the ActingAs element.
        ''' </summary>
        Private actingAsField As EmailAddressType
        
        ''' <summary>
        ''' Serialized inside a RequestedConfiguration wrapper with each entry written as a
        ''' ConfigurationName child, in array order; Nothing omits the wrapper.
        ''' </summary>
        Private requestedConfigurationField() As ServiceConfigurationType
        
        '''<remarks/>
        Public Property ActingAs() As EmailAddressType
            Get
                Return Me.actingAsField
            End Get
            Set
                Me.actingAsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("ConfigurationName", IsNullable:=false)>  _
        Public Property RequestedConfiguration() As ServiceConfigurationType()
            Get
                Return Me.requestedConfigurationField
            End Get
            Set
                Me.requestedConfigurationField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents the GetRooms operation request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetRoomsType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' The only member of the request; Nothing omits RoomList and sends an empty request
        ''' element.
        ''' </summary>
        Private roomListField As EmailAddressType
        
        '''<remarks/>
        Public Property RoomList() As EmailAddressType
            Get
                Return Me.roomListField
            End Get
            Set
                Me.roomListField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents the GetRoomLists operation request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetRoomListsType
        Inherits BaseRequestType
    End Class
    
    '''<summary>
    '''Represents a UpdateUserConfiguration request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class UpdateUserConfigurationType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Holds the complete configuration object to send; the same type is carried by
        ''' CreateUserConfigurationType, so one object can be built once and assigned to either
        ''' request.
        ''' </summary>
        Private userConfigurationField As UserConfigurationType
        
        '''<remarks/>
        Public Property UserConfiguration() As UserConfigurationType
            Get
                Return Me.userConfigurationField
            End Get
            Set
                Me.userConfigurationField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents a GetUserConfiguration request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetUserConfigurationType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Names the configuration to read; Nothing omits the element.
        ''' </summary>
        Private userConfigurationNameField As UserConfigurationNameType
        
        ''' <summary>
        ''' Assigned as a single value of UserConfigurationPropertyType and written as one element.
        ''' </summary>
        Private userConfigurationPropertiesField As UserConfigurationPropertyType
        
        '''<remarks/>
        Public Property UserConfigurationName() As UserConfigurationNameType
            Get
                Return Me.userConfigurationNameField
            End Get
            Set
                Me.userConfigurationNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserConfigurationProperties() As UserConfigurationPropertyType
            Get
                Return Me.userConfigurationPropertiesField
            End Get
            Set
                Me.userConfigurationPropertiesField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents a DeleteUserConfiguration request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class DeleteUserConfigurationType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Names the configuration to delete, using the same name type as the Get request.
        ''' </summary>
        Private userConfigurationNameField As UserConfigurationNameType
        
        '''<remarks/>
        Public Property UserConfigurationName() As UserConfigurationNameType
            Get
                Return Me.userConfigurationNameField
            End Get
            Set
                Me.userConfigurationNameField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents the CreateUserConfiguration request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CreateUserConfigurationType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Holds the complete configuration object for the create request; Nothing omits it.
        ''' </summary>
        Private userConfigurationField As UserConfigurationType
        
        '''<remarks/>
        Public Property UserConfiguration() As UserConfigurationType
            Get
                Return Me.userConfigurationField
            End Get
            Set
                Me.userConfigurationField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents a GetSharingFolder Request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetSharingFolderType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' SmtpAddress and SharedFolderId are independent strings, each omitted when Nothing.
        ''' </summary>
        Private smtpAddressField As String
        
        ''' <summary>
        ''' Written only while dataTypeFieldSpecified is True; otherwise the request carries no data
        ''' type.
        ''' </summary>
        Private dataTypeField As SharingDataType
        
        ''' <summary>
        ''' Companion flag for DataType, set by the serializer on read when the element is present.
        ''' </summary>
        Private dataTypeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Optional string; Nothing omits the SharedFolderId element.
        ''' </summary>
        Private sharedFolderIdField As String
        
        '''<remarks/>
        Public Property SmtpAddress() As String
            Get
                Return Me.smtpAddressField
            End Get
            Set
                Me.smtpAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataType() As SharingDataType
            Get
                Return Me.dataTypeField
            End Get
            Set
                Me.dataTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        <XmlIgnore()>  _
        Public Property DataTypeSpecified() As Boolean
            Get
                Return Me.dataTypeFieldSpecified
            End Get
            Set
                Me.dataTypeFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SharedFolderId() As String
            Get
                Return Me.sharedFolderIdField
            End Get
            Set
                Me.sharedFolderIdField = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents the Exchange Web Services RefreshSharingFolder operation request.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.4016"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.microsoft.com/exchange/services/2006/messages"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class RefreshSharingFolderType
        Inherits BaseRequestType
        
        ''' <summary>
        ''' Declared as FolderIdType with no choice of element names, so it is always written as a
        ''' SharingFolderId element; Nothing omits it.
        ''' </summary>
        Private sharingFolderIdField As FolderIdType
        
        '''<remarks/>
        Public Property SharingFolderId() As FolderIdType
            Get
                Return Me.sharingFolderIdField
            End Get
            Set
                Me.sharingFolderIdField = value
            End Set
        End Property
    End Class
End Namespace
