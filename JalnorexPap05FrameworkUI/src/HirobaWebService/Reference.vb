' Defines the XML data objects exchanged with a file-storage web service. Request classes carry a
' Ticket, folder and file identifiers and registration options. Response classes all derive from
' ResponseBase and add account, customer, folder, file, capacity, notice and deletion details.
' Each class is a plain holder: each public property reads or writes one private field with no
' checks, so an object changes only when a caller or the XmlSerializer assigns it. ResponseBase
' names every derived response with XmlInclude, so the serializer can handle them where a
' ResponseBase is expected. Several classes come as a plain and an Ex pair; no Ex class inherits
' from its plain counterpart.
Namespace HirobaWebService
    
    ''' <summary>
    ''' Account is a response that adds a Ticket, a member name, an FtpInfo string, an InternalId
    ''' and an Integer Timeout to the ResponseBase message members. Like every class here, it is
    ''' marked Serializable, so runtime serialization can process its fields, and
    ''' DebuggerStepThrough, so stepping skips its accessors. AccountEx repeats these five members
    ''' and adds three more, but it is a separate class, so neither can be used where the other is
    ''' typed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Account
        Inherits ResponseBase
        
        ''' <summary>
        ''' Backing field for Ticket, Nothing until assigned. The four request classes also carry a
        ''' Ticket String, but no member in this file copies a value from one object into another.
        ''' </summary>
        Private ticketField As String
        
        Private memberNameField As String
        
        ''' <summary>
        ''' FtpInfo is a single String kept exactly as received; no member here splits it into
        ''' parts, so any structure inside it is left to whoever reads the property.
        ''' </summary>
        Private ftpInfoField As String
        
        ''' <summary>
        ''' InternalId is a String, so an identifier keeps its exact text, leading zeros included,
        ''' instead of being turned into a number.
        ''' </summary>
        Private internalIdField As String
        
        ''' <summary>
        ''' Integer that stays 0 when the XML has no Timeout element, because XmlSerializer leaves
        ''' members it does not find at their defaults; no unit is stated or checked in this class.
        ''' </summary>
        Private timeoutField As Integer
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                ' Each getter in this file returns its backing field directly, and each setter
                ' stores value without checks, so Nothing, empty strings, negative numbers and any
                ' other value are accepted as given.
                Return Me.ticketField
            End Get
            Set
                ' Assigning a property changes only its own field; nothing else is recomputed and
                ' no event is raised, so related members such as Ticket and Timeout can be set in
                ' any order.
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberName() As String
            Get
                Return Me.memberNameField
            End Get
            Set
                Me.memberNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FtpInfo() As String
            Get
                Return Me.ftpInfoField
            End Get
            Set
                Me.ftpInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InternalId() As String
            Get
                Return Me.internalIdField
            End Get
            Set
                Me.internalIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Timeout() As Integer
            Get
                Return Me.timeoutField
            End Get
            Set
                Me.timeoutField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderListEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteFileResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteFTPFileResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Customer)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Account)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Capacity)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderList)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderDetail)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileList)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileDetail)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileRegistResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileDownloadResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Information)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AccountEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CapacityEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderDetailEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileListEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileDetailEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileRegistResponseEx))>  _
    Public MustInherit Class ResponseBase
        
        ''' <summary>
        ''' ResponseBase is MustInherit, so only its derived classes are created, and each of them
        ''' carries these eight message members along with its own. The XmlInclude list on the class
        ''' names each derived type so XmlSerializer can write and read an xsi:type for it when a
        ''' value is typed as ResponseBase. A new derived response needs its own XmlInclude entry
        ''' there, or serializing it through such a member throws.
        ''' </summary>
        Private mESSAGE_TYPE_NORMALField As Integer
        
        ''' <summary>
        ''' The three MESSAGE_TYPE_ members are ordinary read/write instance data, not constants:
        ''' they are 0 in a new object and hold whatever the XML supplies, and they are serialized
        ''' with every response.
        ''' </summary>
        Private mESSAGE_TYPE_ERRORField As Integer
        
        ''' <summary>
        ''' Because all three codes start at 0, they only become distinct after deserialization or
        ''' explicit assignment has filled them; before that, comparing MessageType with any of them
        ''' gives the same answer.
        ''' </summary>
        Private mESSAGE_TYPE_EXCEPTIONField As Integer
        
        Private methodField As String
        
        ''' <summary>
        ''' MessageType holds the kind of message. On an untouched object it and all three
        ''' MESSAGE_TYPE_ values are 0, so a test such as MessageType = MESSAGE_TYPE_ERROR is True
        ''' even though nothing set either field.
        ''' </summary>
        Private messageTypeField As Integer
        
        ''' <summary>
        ''' MessageCode is a String, unlike MessageType, so codes compare as text: "01" and "1" are
        ''' different values here.
        ''' </summary>
        Private messageCodeField As String
        
        Private messageField As String
        
        ''' <summary>
        ''' Dates in these objects are strings; no member parses MessageDate, so its format is
        ''' whatever the sender wrote, and converting it to a Date can fail on unexpected text.
        ''' </summary>
        Private messageDateField As String
        
        '''<remarks/>
        Public Property MESSAGE_TYPE_NORMAL() As Integer
            Get
                ' Because every response type inherits these accessors, each element of a
                ' FileDetails or FolderDetails array carries its own Method and message members,
                ' separate from those of the list that holds it.
                Return Me.mESSAGE_TYPE_NORMALField
            End Get
            Set
                Me.mESSAGE_TYPE_NORMALField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MESSAGE_TYPE_ERROR() As Integer
            Get
                Return Me.mESSAGE_TYPE_ERRORField
            End Get
            Set
                Me.mESSAGE_TYPE_ERRORField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MESSAGE_TYPE_EXCEPTION() As Integer
            Get
                Return Me.mESSAGE_TYPE_EXCEPTIONField
            End Get
            Set
                Me.mESSAGE_TYPE_EXCEPTIONField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Method() As String
            Get
                Return Me.methodField
            End Get
            Set
                Me.methodField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageType() As Integer
            Get
                Return Me.messageTypeField
            End Get
            Set
                Me.messageTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageCode() As String
            Get
                Return Me.messageCodeField
            End Get
            Set
                Me.messageCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageDate() As String
            Get
                Return Me.messageDateField
            End Get
            Set
                Me.messageDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistRequestEx
        
        ''' <summary>
        ''' FileRegistRequestEx has the same twelve members, in the same order, as FileRegistRequest
        ''' below; only the class name differs, so neither can be passed where the other is typed.
        ''' Like the other request classes, it has no base class and so has no Method or message
        ''' members. The three REGIST_MODE_ members are read/write instance fields that start at 0
        ''' and are serialized along with the rest.
        ''' </summary>
        Private rEGIST_MODE_CANCELField As Integer
        
        Private rEGIST_MODE_OVERWRITEField As Integer
        
        Private rEGIST_MODE_COEXISTField As Integer
        
        Private ticketField As String
        
        ''' <summary>
        ''' RegistMode is a plain Integer; no member here limits it to one of the three REGIST_MODE_
        ''' values, so any number is sent as given, including 0 when the property is never set.
        ''' </summary>
        Private registModeField As Integer
        
        ''' <summary>
        ''' FolderID is a String, matching the FolderID on the search requests and on the folder
        ''' detail classes, so type-wise a value from one can be placed in the other without
        ''' conversion.
        ''' </summary>
        Private folderIDField As String
        
        Private fileTitleField As String
        
        Private commentField As String
        
        ''' <summary>
        ''' FileName and FileNameFTP are two separate strings; setting one never changes the other,
        ''' so a request can carry different text in each.
        ''' </summary>
        Private fileNameField As String
        
        Private fileNameFTPField As String
        
        Private registerNameField As String
        
        ''' <summary>
        ''' TimeStamp is held as a String and never parsed here, so its format is whatever the
        ''' caller puts in it.
        ''' </summary>
        Private timeStampField As String
        
        '''<remarks/>
        Public Property REGIST_MODE_CANCEL() As Integer
            Get
                ' Reading REGIST_MODE_CANCEL on a request built in code returns 0 unless it was
                ' assigned, since nothing in the class supplies a value.
                Return Me.rEGIST_MODE_CANCELField
            End Get
            Set
                Me.rEGIST_MODE_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_OVERWRITE() As Integer
            Get
                Return Me.rEGIST_MODE_OVERWRITEField
            End Get
            Set
                Me.rEGIST_MODE_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_COEXIST() As Integer
            Get
                Return Me.rEGIST_MODE_COEXISTField
            End Get
            Set
                Me.rEGIST_MODE_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegistMode() As Integer
            Get
                Return Me.registModeField
            End Get
            Set
                Me.registModeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileNameFTP() As String
            Get
                Return Me.fileNameFTPField
            End Get
            Set
                Me.fileNameFTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TimeStamp() As String
            Get
                Return Me.timeStampField
            End Get
            Set
                Me.timeStampField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileSearchRequestEx
        
        ''' <summary>
        ''' A search request with a Ticket, a FolderID and a FolderKbn; FileSearchRequest below has
        ''' only the first two members, and neither class inherits the other.
        ''' </summary>
        Private ticketField As String
        
        Private folderIDField As String
        
        ''' <summary>
        ''' FolderKbn here is a String, while FolderDetail and FolderDetailEx store FolderKbn as an
        ''' Integer. Moving a value between them needs a conversion: CStr(2) gives "2" and CInt("2")
        ''' gives 2, and CInt of non-numeric text throws.
        ''' </summary>
        Private folderKbnField As String
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderKbn() As String
            Get
                ' An unset FolderKbn is Nothing, not an empty string, because String fields start
                ' as Nothing.
                Return Me.folderKbnField
            End Get
            Set
                Me.folderKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistRequest
        
        ''' <summary>
        ''' The same twelve members as FileRegistRequestEx above. The REGIST_MODE_ codes are
        ''' instance fields, starting at 0 and serialized with the request, so they are not shared
        ''' across objects.
        ''' </summary>
        Private rEGIST_MODE_CANCELField As Integer
        
        Private rEGIST_MODE_OVERWRITEField As Integer
        
        Private rEGIST_MODE_COEXISTField As Integer
        
        Private ticketField As String
        
        ''' <summary>
        ''' Any Integer is accepted for RegistMode; a value matching none of the REGIST_MODE_ fields
        ''' is stored and sent unchanged.
        ''' </summary>
        Private registModeField As Integer
        
        Private folderIDField As String
        
        Private fileTitleField As String
        
        Private commentField As String
        
        Private fileNameField As String
        
        ''' <summary>
        ''' FileNameFTP is independent of FileName; FileDownloadResponse carries a pair with the
        ''' same two names.
        ''' </summary>
        Private fileNameFTPField As String
        
        Private registerNameField As String
        
        Private timeStampField As String
        
        '''<remarks/>
        Public Property REGIST_MODE_CANCEL() As Integer
            Get
                Return Me.rEGIST_MODE_CANCELField
            End Get
            Set
                Me.rEGIST_MODE_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_OVERWRITE() As Integer
            Get
                Return Me.rEGIST_MODE_OVERWRITEField
            End Get
            Set
                Me.rEGIST_MODE_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_COEXIST() As Integer
            Get
                Return Me.rEGIST_MODE_COEXISTField
            End Get
            Set
                Me.rEGIST_MODE_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegistMode() As Integer
            Get
                Return Me.registModeField
            End Get
            Set
                Me.registModeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileNameFTP() As String
            Get
                Return Me.fileNameFTPField
            End Get
            Set
                Me.fileNameFTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TimeStamp() As String
            Get
                Return Me.timeStampField
            End Get
            Set
                Me.timeStampField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileSearchRequest
        
        ''' <summary>
        ''' A minimal search request holding only a Ticket and a FolderID, both strings that stay
        ''' Nothing until set.
        ''' </summary>
        Private ticketField As String
        
        Private folderIDField As String
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Customer
        Inherits ResponseBase
        
        ''' <summary>
        ''' Customer adds a name and a CustomerLibFolderId string to the message members. The ID is
        ''' a String, like FolderID elsewhere, so type-wise it can go into a request's FolderID
        ''' without conversion.
        ''' </summary>
        Private customerNameField As String
        
        Private customerLibFolderIdField As String
        
        '''<remarks/>
        Public Property CustomerName() As String
            Get
                ' Returns Nothing when the XML had no CustomerName element, since the field is
                ' never given a default.
                Return Me.customerNameField
            End Get
            Set
                Me.customerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerLibFolderId() As String
            Get
                Return Me.customerLibFolderIdField
            End Get
            Set
                Me.customerLibFolderIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistResponseEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' FileRegistResponseEx repeats the eight members of FileRegistResponse and adds CustomerId
        ''' and FoldKbn. The six RESULT_ codes travel with each response and start at 0, like the
        ''' other code fields.
        ''' </summary>
        Private rESULT_CANCELField As Integer
        
        Private rESULT_OVERWRITEField As Integer
        
        Private rESULT_COEXISTField As Integer
        
        Private rESULT_OVERWRITE_THEN_COEXISTField As Integer
        
        Private rESULT_NOFILEField As Integer
        
        Private rESULT_COEXIST_THEN_DELETEDField As Integer
        
        ''' <summary>
        ''' Result can be read against the six RESULT_ values carried in the same object, but this
        ''' class compares nothing. If the XML lacks them, Result and all six stay 0, so every
        ''' equality test between them is True.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' FileID is a String, the same type as FileID in FileDetail and FileDetailEx, so the two
        ''' can be compared as text without conversion.
        ''' </summary>
        Private fileIDField As String
        
        Private customerIdField As String
        
        ''' <summary>
        ''' The property is named FoldKbn, not FolderKbn. XmlSerializer matches element names to
        ''' property names exactly, so renaming it would stop the value from being read from
        ''' existing XML. It is also a String, unlike the Integer FolderKbn on the folder details.
        ''' </summary>
        Private foldKbnField As String
        
        '''<remarks/>
        Public Property RESULT_CANCEL() As Integer
            Get
                Return Me.rESULT_CANCELField
            End Get
            Set
                Me.rESULT_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE() As Integer
            Get
                Return Me.rESULT_OVERWRITEField
            End Get
            Set
                Me.rESULT_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST() As Integer
            Get
                Return Me.rESULT_COEXISTField
            End Get
            Set
                Me.rESULT_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE_THEN_COEXIST() As Integer
            Get
                Return Me.rESULT_OVERWRITE_THEN_COEXISTField
            End Get
            Set
                Me.rESULT_OVERWRITE_THEN_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_NOFILE() As Integer
            Get
                Return Me.rESULT_NOFILEField
            End Get
            Set
                Me.rESULT_NOFILEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST_THEN_DELETED() As Integer
            Get
                Return Me.rESULT_COEXIST_THEN_DELETEDField
            End Get
            Set
                Me.rESULT_COEXIST_THEN_DELETEDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Result() As Integer
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerId() As String
            Get
                Return Me.customerIdField
            End Get
            Set
                Me.customerIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FoldKbn() As String
            Get
                Return Me.foldKbnField
            End Get
            Set
                Me.foldKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileDetailEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' FileDetailEx repeats the ten members of FileDetail in the same order and adds two
        ''' customer box IDs and PublishUrlFlg. The two PUBLIC_KBN_ codes are serialized instance
        ''' fields that start at 0.
        ''' </summary>
        Private pUBLIC_KBN_PRIVATEField As Integer
        
        Private pUBLIC_KBN_PUBLICField As Integer
        
        Private fileIDField As String
        
        Private fileTitleField As String
        
        Private fileNameField As String
        
        ''' <summary>
        ''' PublicKbn is an Integer that is stored without being checked against PUBLIC_KBN_PRIVATE
        ''' or PUBLIC_KBN_PUBLIC. If none of the three was filled, all read 0 and match each other.
        ''' </summary>
        Private publicKbnField As Integer
        
        Private commentField As String
        
        Private registerNameField As String
        
        ''' <summary>
        ''' FileSize is a Long, so sizes above Integer's 2,147,483,647 fit: a 3,000,000,000-byte
        ''' file is held exactly, and assigning it to an Integer variable would throw an
        ''' OverflowException.
        ''' </summary>
        Private fileSizeField As Long
        
        ''' <summary>
        ''' Date_Update is a String, never parsed here; converting it to a Date is left to whoever
        ''' reads it.
        ''' </summary>
        Private date_UpdateField As String
        
        Private customerBoxOfficeIdField As String
        
        Private customerBoxCustomerIdField As String
        
        ''' <summary>
        ''' A Boolean defaults to False, so a response without this element reads the same as one
        ''' that explicitly sent false.
        ''' </summary>
        Private publishUrlFlgField As Boolean
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PRIVATE() As Integer
            Get
                ' An unset PUBLIC_KBN_PRIVATE returns 0, the Integer default.
                Return Me.pUBLIC_KBN_PRIVATEField
            End Get
            Set
                Me.pUBLIC_KBN_PRIVATEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PUBLIC() As Integer
            Get
                Return Me.pUBLIC_KBN_PUBLICField
            End Get
            Set
                Me.pUBLIC_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublicKbn() As Integer
            Get
                Return Me.publicKbnField
            End Get
            Set
                Me.publicKbnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileSize() As Long
            Get
                Return Me.fileSizeField
            End Get
            Set
                Me.fileSizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Date_Update() As String
            Get
                Return Me.date_UpdateField
            End Get
            Set
                Me.date_UpdateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBoxOfficeId() As String
            Get
                Return Me.customerBoxOfficeIdField
            End Get
            Set
                Me.customerBoxOfficeIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBoxCustomerId() As String
            Get
                Return Me.customerBoxCustomerIdField
            End Get
            Set
                Me.customerBoxCustomerIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublishUrlFlg() As Boolean
            Get
                Return Me.publishUrlFlgField
            End Get
            Set
                Me.publishUrlFlgField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileListEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' An array of FileDetailEx, not FileDetail. The two detail classes share no base other
        ''' than ResponseBase, so an element of one cannot be stored in an array of the other. The
        ''' array is Nothing until assigned, so check it before looping.
        ''' </summary>
        Private fileDetailsField() As FileDetailEx
        
        '''<remarks/>
        Public Property FileDetails() As FileDetailEx()
            Get
                ' Returns the stored array itself, so changing its elements through the returned
                ' reference changes this object's contents as well.
                Return Me.fileDetailsField
            End Get
            Set
                Me.fileDetailsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderDetailEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' The three FOLDER_KBN_ codes are read/write instance fields that start at 0 and are
        ''' serialized with the folder; FolderDetail below has the same six members in the same
        ''' order.
        ''' </summary>
        Private fOLDER_KBN_OFFICEField As Integer
        
        Private fOLDER_KBN_PAPWINField As Integer
        
        Private fOLDER_KBN_PUBLICField As Integer
        
        Private folderIDField As String
        
        Private folderNameField As String
        
        ''' <summary>
        ''' FolderKbn is an Integer here but a String on FileSearchRequestEx, so passing one to the
        ''' other needs a conversion such as CStr.
        ''' </summary>
        Private folderKbnField As Integer
        
        '''<remarks/>
        Public Property FOLDER_KBN_OFFICE() As Integer
            Get
                Return Me.fOLDER_KBN_OFFICEField
            End Get
            Set
                Me.fOLDER_KBN_OFFICEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PAPWIN() As Integer
            Get
                Return Me.fOLDER_KBN_PAPWINField
            End Get
            Set
                Me.fOLDER_KBN_PAPWINField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PUBLIC() As Integer
            Get
                Return Me.fOLDER_KBN_PUBLICField
            End Get
            Set
                Me.fOLDER_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderName() As String
            Get
                Return Me.folderNameField
            End Get
            Set
                Me.folderNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderKbn() As Integer
            Get
                Return Me.folderKbnField
            End Get
            Set
                Me.folderKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderListEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Holds FolderDetailEx elements, each with its own message members. The array stays
        ''' Nothing when unset, which is different from an empty array, so code that loops over it
        ''' must check for Nothing first.
        ''' </summary>
        Private folderDetailsField() As FolderDetailEx
        
        '''<remarks/>
        Public Property FolderDetails() As FolderDetailEx()
            Get
                Return Me.folderDetailsField
            End Get
            Set
                Me.folderDetailsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class CapacityEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' CapacityEx stores maximum and used sizes as Long values and derives nothing from them.
        ''' Remaining space has to be worked out by the reader: for example, 10,737,418,240 minus
        ''' 2,147,483,648 gives 8,589,934,592, a value that would not fit in an Integer.
        ''' </summary>
        Private max_SizeField As Long
        
        Private used_SizeField As Long
        
        ''' <summary>
        ''' The CustomerBox_ pair is a second, separate maximum/used pair; nothing in the class
        ''' links it to Max_Size or Used_Size or checks that a used value stays under its maximum.
        ''' </summary>
        Private customerBox_Max_SizeField As Long
        
        Private customerBox_Used_SizeField As Long
        
        '''<remarks/>
        Public Property Max_Size() As Long
            Get
                Return Me.max_SizeField
            End Get
            Set
                Me.max_SizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Used_Size() As Long
            Get
                Return Me.used_SizeField
            End Get
            Set
                Me.used_SizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBox_Max_Size() As Long
            Get
                Return Me.customerBox_Max_SizeField
            End Get
            Set
                Me.customerBox_Max_SizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBox_Used_Size() As Long
            Get
                Return Me.customerBox_Used_SizeField
            End Get
            Set
                Me.customerBox_Used_SizeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class AccountEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' AccountEx has the five members of Account in the same order, then GroupKbn, GroupId and
        ''' MemberAuthFlg, all as strings.
        ''' </summary>
        Private ticketField As String
        
        Private memberNameField As String
        
        Private ftpInfoField As String
        
        Private internalIdField As String
        
        ''' <summary>
        ''' Like Account.Timeout, this stays 0 when the XML does not include it.
        ''' </summary>
        Private timeoutField As Integer
        
        Private groupKbnField As String
        
        Private groupIdField As String
        
        ''' <summary>
        ''' MemberAuthFlg is a String, not a Boolean like PublishUrlFlg, so a test on it compares
        ''' text: "1", "true" and "True" are three different values.
        ''' </summary>
        Private memberAuthFlgField As String
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberName() As String
            Get
                Return Me.memberNameField
            End Get
            Set
                Me.memberNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FtpInfo() As String
            Get
                Return Me.ftpInfoField
            End Get
            Set
                Me.ftpInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InternalId() As String
            Get
                Return Me.internalIdField
            End Get
            Set
                Me.internalIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Timeout() As Integer
            Get
                Return Me.timeoutField
            End Get
            Set
                Me.timeoutField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GroupKbn() As String
            Get
                Return Me.groupKbnField
            End Get
            Set
                Me.groupKbnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GroupId() As String
            Get
                Return Me.groupIdField
            End Get
            Set
                Me.groupIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberAuthFlg() As String
            Get
                Return Me.memberAuthFlgField
            End Get
            Set
                Me.memberAuthFlgField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Information
        Inherits ResponseBase
        
        ''' <summary>
        ''' Information holds a notice: IssueDate, Title, Text and Url, all strings kept exactly as
        ''' received and none of them checked.
        ''' </summary>
        Private issueDateField As String
        
        Private titleField As String
        
        Private textField As String
        
        ''' <summary>
        ''' Url is a String rather than a Uri, so it is never validated here; building a Uri from
        ''' malformed text throws a UriFormatException.
        ''' </summary>
        Private urlField As String
        
        '''<remarks/>
        Public Property IssueDate() As String
            Get
                Return Me.issueDateField
            End Get
            Set
                Me.issueDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class DeleteFTPFileResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' DeleteFTPFileResponse and DeleteFileResponse have the same shape, one FileName beyond
        ''' the message members, but they are distinct types with separate XmlInclude entries on
        ''' ResponseBase.
        ''' </summary>
        Private fileNameField As String
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class DeleteFileResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' FileName is the only member this response adds; it is Nothing when the XML does not
        ''' include it.
        ''' </summary>
        Private fileNameField As String
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileDownloadResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' FileDownloadResponse pairs FileName with a separate FileNameFTP and a Date_Update
        ''' string. Like the other responses, it also carries the inherited message members.
        ''' </summary>
        Private fileNameField As String
        
        Private fileNameFTPField As String
        
        ''' <summary>
        ''' The update date is a String, as on the file detail classes, so no date arithmetic or
        ''' parsing happens here.
        ''' </summary>
        Private date_UpdateField As String
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileNameFTP() As String
            Get
                Return Me.fileNameFTPField
            End Get
            Set
                Me.fileNameFTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Date_Update() As String
            Get
                Return Me.date_UpdateField
            End Get
            Set
                Me.date_UpdateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' FileRegistResponse is the shorter form of FileRegistResponseEx, holding its first eight
        ''' members. The six RESULT_ codes are per-object data that start at 0.
        ''' </summary>
        Private rESULT_CANCELField As Integer
        
        Private rESULT_OVERWRITEField As Integer
        
        Private rESULT_COEXISTField As Integer
        
        Private rESULT_OVERWRITE_THEN_COEXISTField As Integer
        
        Private rESULT_NOFILEField As Integer
        
        Private rESULT_COEXIST_THEN_DELETEDField As Integer
        
        ''' <summary>
        ''' Result is stored as received and is not checked against the RESULT_ values; a number
        ''' that matches none of them is kept unchanged.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' FileID is a String, so it compares with FileDetail.FileID as text without conversion.
        ''' </summary>
        Private fileIDField As String
        
        '''<remarks/>
        Public Property RESULT_CANCEL() As Integer
            Get
                Return Me.rESULT_CANCELField
            End Get
            Set
                Me.rESULT_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE() As Integer
            Get
                Return Me.rESULT_OVERWRITEField
            End Get
            Set
                Me.rESULT_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST() As Integer
            Get
                Return Me.rESULT_COEXISTField
            End Get
            Set
                Me.rESULT_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE_THEN_COEXIST() As Integer
            Get
                Return Me.rESULT_OVERWRITE_THEN_COEXISTField
            End Get
            Set
                Me.rESULT_OVERWRITE_THEN_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_NOFILE() As Integer
            Get
                Return Me.rESULT_NOFILEField
            End Get
            Set
                Me.rESULT_NOFILEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST_THEN_DELETED() As Integer
            Get
                Return Me.rESULT_COEXIST_THEN_DELETEDField
            End Get
            Set
                Me.rESULT_COEXIST_THEN_DELETEDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Result() As Integer
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileDetail
        Inherits ResponseBase
        
        ''' <summary>
        ''' FileDetail holds the first ten members of FileDetailEx, without the two customer box IDs
        ''' and PublishUrlFlg, and is not a base class of it.
        ''' </summary>
        Private pUBLIC_KBN_PRIVATEField As Integer
        
        Private pUBLIC_KBN_PUBLICField As Integer
        
        Private fileIDField As String
        
        Private fileTitleField As String
        
        Private fileNameField As String
        
        ''' <summary>
        ''' PublicKbn is an Integer, while both PUBLIC_KBN_ codes start at 0, so an unset PublicKbn
        ''' equals both codes.
        ''' </summary>
        Private publicKbnField As Integer
        
        Private commentField As String
        
        Private registerNameField As String
        
        ''' <summary>
        ''' A Long, so a size such as 5,000,000,000 bytes is held exactly; it would overflow an
        ''' Integer.
        ''' </summary>
        Private fileSizeField As Long
        
        Private date_UpdateField As String
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PRIVATE() As Integer
            Get
                Return Me.pUBLIC_KBN_PRIVATEField
            End Get
            Set
                Me.pUBLIC_KBN_PRIVATEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PUBLIC() As Integer
            Get
                Return Me.pUBLIC_KBN_PUBLICField
            End Get
            Set
                Me.pUBLIC_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublicKbn() As Integer
            Get
                Return Me.publicKbnField
            End Get
            Set
                Me.publicKbnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileSize() As Long
            Get
                Return Me.fileSizeField
            End Get
            Set
                Me.fileSizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Date_Update() As String
            Get
                Return Me.date_UpdateField
            End Get
            Set
                Me.date_UpdateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileList
        Inherits ResponseBase
        
        ''' <summary>
        ''' An array of FileDetail, and it is Nothing when unset. FileListEx uses FileDetailEx
        ''' instead, so the two lists cannot share arrays.
        ''' </summary>
        Private fileDetailsField() As FileDetail
        
        '''<remarks/>
        Public Property FileDetails() As FileDetail()
            Get
                ' The getter returns the same array reference it holds, not a copy of it.
                Return Me.fileDetailsField
            End Get
            Set
                Me.fileDetailsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderDetail
        Inherits ResponseBase
        
        ''' <summary>
        ''' The same six members as FolderDetailEx; the FOLDER_KBN_ codes are instance fields that
        ''' start at 0 and are sent with each folder.
        ''' </summary>
        Private fOLDER_KBN_OFFICEField As Integer
        
        Private fOLDER_KBN_PAPWINField As Integer
        
        Private fOLDER_KBN_PUBLICField As Integer
        
        Private folderIDField As String
        
        Private folderNameField As String
        
        ''' <summary>
        ''' The Integer folder kind is stored without being checked against the three FOLDER_KBN_
        ''' values.
        ''' </summary>
        Private folderKbnField As Integer
        
        '''<remarks/>
        Public Property FOLDER_KBN_OFFICE() As Integer
            Get
                Return Me.fOLDER_KBN_OFFICEField
            End Get
            Set
                Me.fOLDER_KBN_OFFICEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PAPWIN() As Integer
            Get
                Return Me.fOLDER_KBN_PAPWINField
            End Get
            Set
                Me.fOLDER_KBN_PAPWINField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PUBLIC() As Integer
            Get
                Return Me.fOLDER_KBN_PUBLICField
            End Get
            Set
                Me.fOLDER_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderName() As String
            Get
                Return Me.folderNameField
            End Get
            Set
                Me.folderNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderKbn() As Integer
            Get
                Return Me.folderKbnField
            End Get
            Set
                Me.folderKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderList
        Inherits ResponseBase
        
        ''' <summary>
        ''' FolderList holds FolderDetail elements, and it is Nothing until set. FolderListEx holds
        ''' FolderDetailEx instead, so the two element types cannot be mixed.
        ''' </summary>
        Private folderDetailsField() As FolderDetail
        
        '''<remarks/>
        Public Property FolderDetails() As FolderDetail()
            Get
                ' Returns the stored array reference, so changes to its elements affect this list
                ' directly.
                Return Me.folderDetailsField
            End Get
            Set
                Me.folderDetailsField = value
            End Set
        End Property
    End Class
End Namespace
