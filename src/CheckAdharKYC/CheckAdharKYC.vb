' Defines the XML message shapes for a web service that runs identity checks keyed by a uid. The
' request classes carry agencyCode, transactionId and uid, plus data for one kind of check: finger
' or iris captures, a one-time password, or demographic fields. The response classes carry
' responseCode, responseDesc and transactionId, plus results for their check. XmlSerializer writes
' each request object as XML under the namespace in its XmlType attribute and reads reply XML back
' into a response object, using each property name as its element name. Three
' AsyncCompletedEventArgs subclasses carry an asynchronous call's outcome and expose the reply
' through a Result property that first rethrows any stored failure or cancellation. None of the
' classes share state or require a call order.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CheckAdharKYC
    
    ''' <summary>
    ''' Every data class below has these attributes. SerializableAttribute lets runtime serializers
    ''' write the private fields. XmlTypeAttribute places the type in the XML namespace that the
    ''' service's schema uses, so changing that string stops the XML from matching what the service
    ''' sends and expects. DebuggerStepThrough makes the debugger step over the accessors.
    ''' DesignerCategory "code" makes Visual Studio open the file in the code view rather than a
    ''' designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://biobestfingerdetection.webservice.prisavo.com/xsd")>  _
    Public Class BioBFDRequest
        
        ''' <summary>
        ''' Request for one uid with a capture for each of ten fingers, stored as a BioData string
        ''' and a BioPosition string per finger. The left hand comes first, then the right, and
        ''' within each hand the fingers run in alphabetical order. Every member is a plain String
        ''' with no checks, so nothing forces a pair to be filled together. A finger left as Nothing
        ''' is written as an empty element marked xsi:nil="true" because IsNullable is true.
        ''' </summary>
        Private agencyCodeField As String
        
        ''' <summary>
        ''' Each finger's data string and its position string are separate fields. This class stores
        ''' whatever text the caller supplies and never inspects, converts or checks it.
        ''' </summary>
        Private leftIndexFingerBioDataField As String
        
        ''' <summary>
        ''' The position is free text, not an enum, so it must be supplied exactly as the service
        ''' spells it. No mapping or range check happens here.
        ''' </summary>
        Private leftIndexFingerBioPositionField As String
        
        Private leftLittleFingerBioDataField As String
        
        Private leftLittleFingerBioPositionField As String
        
        Private leftMiddleFingerBioDataField As String
        
        Private leftMiddleFingerBioPositionField As String
        
        Private leftRingFingerBioDataField As String
        
        Private leftRingFingerBioPositionField As String
        
        Private leftThumbFingerBioDataField As String
        
        Private leftThumbFingerBioPositionField As String
        
        Private rightIndexFingerBioDataField As String
        
        Private rightIndexFingerBioPositionField As String
        
        Private rightLittleFingerBioDataField As String
        
        Private rightLittleFingerBioPositionField As String
        
        Private rightMiddleFingerBioDataField As String
        
        Private rightMiddleFingerBioPositionField As String
        
        Private rightRingFingerBioDataField As String
        
        Private rightRingFingerBioPositionField As String
        
        Private rightThumbFingerBioDataField As String
        
        Private rightThumbFingerBioPositionField As String
        
        ''' <summary>
        ''' Every request and response class in this file carries a transactionId. A caller can
        ''' therefore compare the value echoed in a reply with the one it sent.
        ''' </summary>
        Private transactionIdField As String
        
        ''' <summary>
        ''' The uid is kept as a String, not a number, so leading zeros and any characters the
        ''' caller includes pass into the XML unchanged. No length or digit check is made.
        ''' </summary>
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                ' Getters return the stored reference as is. Strings are immutable, so a caller
                ' cannot change this object through the value it gets back.
                Return Me.agencyCodeField
            End Get
            Set
                ' Setters store the value without validation. Nothing and an empty string differ
                ' on the wire: with IsNullable true, Nothing becomes an agencyCode element
                ' carrying xsi:nil="true", while "" becomes an empty agencyCode element with no
                ' nil marker.
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftIndexFingerBioData() As String
            Get
                Return Me.leftIndexFingerBioDataField
            End Get
            Set
                ' The finger setters are independent of one another. Setting a data string does
                ' not clear or require the matching position, and setting one finger leaves the
                ' other nine as they were.
                Me.leftIndexFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftIndexFingerBioPosition() As String
            Get
                Return Me.leftIndexFingerBioPositionField
            End Get
            Set
                Me.leftIndexFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftLittleFingerBioData() As String
            Get
                Return Me.leftLittleFingerBioDataField
            End Get
            Set
                Me.leftLittleFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftLittleFingerBioPosition() As String
            Get
                Return Me.leftLittleFingerBioPositionField
            End Get
            Set
                Me.leftLittleFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftMiddleFingerBioData() As String
            Get
                Return Me.leftMiddleFingerBioDataField
            End Get
            Set
                Me.leftMiddleFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftMiddleFingerBioPosition() As String
            Get
                Return Me.leftMiddleFingerBioPositionField
            End Get
            Set
                Me.leftMiddleFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftRingFingerBioData() As String
            Get
                Return Me.leftRingFingerBioDataField
            End Get
            Set
                Me.leftRingFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftRingFingerBioPosition() As String
            Get
                Return Me.leftRingFingerBioPositionField
            End Get
            Set
                Me.leftRingFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftThumbFingerBioData() As String
            Get
                Return Me.leftThumbFingerBioDataField
            End Get
            Set
                Me.leftThumbFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leftThumbFingerBioPosition() As String
            Get
                Return Me.leftThumbFingerBioPositionField
            End Get
            Set
                Me.leftThumbFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightIndexFingerBioData() As String
            Get
                Return Me.rightIndexFingerBioDataField
            End Get
            Set
                Me.rightIndexFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightIndexFingerBioPosition() As String
            Get
                Return Me.rightIndexFingerBioPositionField
            End Get
            Set
                Me.rightIndexFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightLittleFingerBioData() As String
            Get
                Return Me.rightLittleFingerBioDataField
            End Get
            Set
                Me.rightLittleFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightLittleFingerBioPosition() As String
            Get
                Return Me.rightLittleFingerBioPositionField
            End Get
            Set
                Me.rightLittleFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightMiddleFingerBioData() As String
            Get
                Return Me.rightMiddleFingerBioDataField
            End Get
            Set
                Me.rightMiddleFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightMiddleFingerBioPosition() As String
            Get
                Return Me.rightMiddleFingerBioPositionField
            End Get
            Set
                Me.rightMiddleFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightRingFingerBioData() As String
            Get
                Return Me.rightRingFingerBioDataField
            End Get
            Set
                Me.rightRingFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightRingFingerBioPosition() As String
            Get
                Return Me.rightRingFingerBioPositionField
            End Get
            Set
                Me.rightRingFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightThumbFingerBioData() As String
            Get
                Return Me.rightThumbFingerBioDataField
            End Get
            Set
                Me.rightThumbFingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property rightThumbFingerBioPosition() As String
            Get
                Return Me.rightThumbFingerBioPositionField
            End Get
            Set
                ' This is the last of the ten pairs. No ElementName is given, so XmlSerializer
                ' uses the property name verbatim, casing included, as the element name. Renaming
                ' a property or adding a finger changes the XML this class produces.
                Me.rightThumbFingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                ' As in every class here, transactionId is plain text set by the caller. This
                ' class neither generates nor checks uniqueness, so two requests can carry the
                ' same value if the caller reuses it.
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://otpgeneration.webservice.prisavo.com/xsd")>  _
    Public Class OTPGeneration
        
        ''' <summary>
        ''' Request asking for a one-time password for a uid. It adds only a channel string to the
        ''' agencyCode, transactionId and uid fields common to the requests here. The password is
        ''' later submitted in a ValidateOTP object, which has no channel field. Nothing in these
        ''' classes ties the two requests together beyond the uid and transactionId values the
        ''' caller puts in them.
        ''' </summary>
        Private agencyCodeField As String
        
        ''' <summary>
        ''' Channel is an unconstrained string. The class limits it to no particular values, so
        ''' valid choices come from the service's contract rather than from this code.
        ''' </summary>
        Private channelField As String
        
        Private transactionIdField As String
        
        ''' <summary>
        ''' SerializableAttribute makes runtime serialization record these private fields by name,
        ''' for example uidField. Renaming a backing field therefore changes that serialized form
        ''' even when the XML, which follows the property names, stays the same.
        ''' </summary>
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property channel() As String
            Get
                ' The getter returns exactly what was set or read from XML. No default value
                ' replaces Nothing.
                Return Me.channelField
            End Get
            Set
                Me.channelField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                ' XmlSerializer only writes and reads public properties that have both a getter
                ' and a setter. Making one of these properties ReadOnly would silently drop its
                ' element from the XML.
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://aadhaarvalidation.webservice.prisavo.com/xsd")>  _
    Public Class AadhaarValidation
        
        ''' <summary>
        ''' This is the smallest request in the file, holding only agencyCode, transactionId and
        ''' uid, with no biometric, password or demographic data. These three fields appear in every
        ''' request class here, so code that builds several kinds of request can fill them the same
        ''' way for each.
        ''' </summary>
        Private agencyCodeField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                ' The agency code is stored as given. Nothing here checks that it matches the
                ' agency code used on other requests in the same flow.
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                ' None of the classes override Equals. Two objects holding identical strings
                ' therefore compare as unequal under Equals, which checks reference identity.
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demoauthenticationwithall.webservice.prisavo.com/xsd")>  _
    Public Class DemoAuthwithall
        
        ''' <summary>
        ''' Request carrying a uid with demographic details to compare: name, age and date of birth,
        ''' gender, contact details, and an address given both as separate parts and as one
        ''' full-address string. As far as this class is concerned, all twenty-six properties are
        ''' optional strings. It enforces no combination, so which fields to fill depends on the
        ''' check the caller wants.
        ''' </summary>
        Private ageField As String
        
        Private agencyCodeField As String
        
        Private buildingField As String
        
        Private careOfNameField As String
        
        ''' <summary>
        ''' The date of birth is a String, so its format is whatever the caller writes. No DateTime
        ''' parsing happens here, and dobType sits beside it as a separate, unchecked string.
        ''' </summary>
        Private dateOfBirthField As String
        
        Private districtField As String
        
        Private dobTypeField As String
        
        Private emailField As String
        
        Private genderField As String
        
        Private landmarkField As String
        
        Private localityField As String
        
        Private nameField As String
        
        ''' <summary>
        ''' nameMatchStrategy and nameMatchStrategyValue are two independent strings. Nothing here
        ''' checks that a value is given when a strategy is, so the caller must set the pair
        ''' consistently.
        ''' </summary>
        Private nameMatchStrategyField As String
        
        Private nameMatchStrategyValueField As String
        
        ''' <summary>
        ''' The full-address group has the same layout as the name pair: a strategy, a match value
        ''' and the address text itself. It is separate from the part-by-part address fields, and
        ''' this class sends both sets if both are filled.
        ''' </summary>
        Private personalFullAddressMatchStrategyField As String
        
        Private personalFullAddressMatchValueField As String
        
        Private personalFullAddressValueField As String
        
        Private phoneNoField As String
        
        ''' <summary>
        ''' The PIN code is kept as text, so a value such as "012345" keeps its leading zero. A
        ''' numeric type would drop that zero.
        ''' </summary>
        Private pinCodeField As String
        
        Private postOfficeNameField As String
        
        Private stateField As String
        
        Private streetField As String
        
        Private subDistrictField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        ''' <summary>
        ''' The response class GeteKYCResponse uses different names for the nearest fields:
        ''' villageTownCity, careOf and dob instead of villageOrTownOrCity, careOfName and
        ''' dateOfBirth. Element names follow property names exactly, so copying reply data into
        ''' this request must map these fields by hand.
        ''' </summary>
        Private villageOrTownOrCityField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property age() As String
            Get
                ' Age is text, not an Integer, so a value like "35" is sent as typed. Nothing here
                ' checks it against dateOfBirth.
                Return Me.ageField
            End Get
            Set
                Me.ageField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property building() As String
            Get
                Return Me.buildingField
            End Get
            Set
                Me.buildingField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property careOfName() As String
            Get
                Return Me.careOfNameField
            End Get
            Set
                Me.careOfNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dateOfBirth() As String
            Get
                Return Me.dateOfBirthField
            End Get
            Set
                Me.dateOfBirthField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property district() As String
            Get
                Return Me.districtField
            End Get
            Set
                Me.districtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dobType() As String
            Get
                Return Me.dobTypeField
            End Get
            Set
                Me.dobTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property gender() As String
            Get
                Return Me.genderField
            End Get
            Set
                Me.genderField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property landmark() As String
            Get
                Return Me.landmarkField
            End Get
            Set
                Me.landmarkField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property locality() As String
            Get
                Return Me.localityField
            End Get
            Set
                Me.localityField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property name() As String
            Get
                ' The name is sent exactly as set. No trimming or case change happens here, so any
                ' normalisation the comparison needs must be done before assignment.
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property nameMatchStrategy() As String
            Get
                Return Me.nameMatchStrategyField
            End Get
            Set
                Me.nameMatchStrategyField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property nameMatchStrategyValue() As String
            Get
                Return Me.nameMatchStrategyValueField
            End Get
            Set
                Me.nameMatchStrategyValueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property personalFullAddressMatchStrategy() As String
            Get
                Return Me.personalFullAddressMatchStrategyField
            End Get
            Set
                Me.personalFullAddressMatchStrategyField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property personalFullAddressMatchValue() As String
            Get
                Return Me.personalFullAddressMatchValueField
            End Get
            Set
                Me.personalFullAddressMatchValueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property personalFullAddressValue() As String
            Get
                Return Me.personalFullAddressValueField
            End Get
            Set
                Me.personalFullAddressValueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property phoneNo() As String
            Get
                Return Me.phoneNoField
            End Get
            Set
                Me.phoneNoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pinCode() As String
            Get
                Return Me.pinCodeField
            End Get
            Set
                Me.pinCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property postOfficeName() As String
            Get
                Return Me.postOfficeNameField
            End Get
            Set
                Me.postOfficeNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property street() As String
            Get
                Return Me.streetField
            End Get
            Set
                Me.streetField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property subDistrict() As String
            Get
                Return Me.subDistrictField
            End Get
            Set
                Me.subDistrictField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                ' As in the other request classes, uid is one more nullable string. A request left
                ' with uid as Nothing still serializes, with a nil uid element.
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property villageOrTownOrCity() As String
            Get
                Return Me.villageOrTownOrCityField
            End Get
            Set
                Me.villageOrTownOrCityField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://auarequest.webservice.prisavo.com/xsd")>  _
    Public Class ValidateFP
        
        ''' <summary>
        ''' Request with a single finger capture: one fingerBioData and one fingerBioPosition, where
        ''' BioBFDRequest has ten pairs. It shares its XmlType namespace with ValidateOTP and
        ''' ValidateIRIS. These three types must keep distinct names for XmlSerializer to tell them
        ''' apart within that namespace.
        ''' </summary>
        Private agencyCodeField As String
        
        Private fingerBioDataField As String
        
        Private fingerBioPositionField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property fingerBioData() As String
            Get
                ' The capture string is stored untouched. The class does not decode it, check its
                ' length or link it to fingerBioPosition.
                Return Me.fingerBioDataField
            End Get
            Set
                Me.fingerBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property fingerBioPosition() As String
            Get
                Return Me.fingerBioPositionField
            End Get
            Set
                Me.fingerBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://auarequest.webservice.prisavo.com/xsd")>  _
    Public Class ValidateOTP
        
        ''' <summary>
        ''' Request that submits a one-time password for a uid. otpNumber is its only field beyond
        ''' agencyCode, transactionId and uid.
        ''' </summary>
        Private agencyCodeField As String
        
        ''' <summary>
        ''' The OTP is kept as a String so a value like "004213" keeps its leading zeros. Stored as
        ''' an Integer, it would become 4213 and the value sent would change.
        ''' </summary>
        Private otpNumberField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property otpNumber() As String
            Get
                Return Me.otpNumberField
            End Get
            Set
                Me.otpNumberField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://kuaresponse.common.webservice.prisavo.com/xsd")>  _
    Public Class GeteKYCResponse
        
        ''' <summary>
        ''' Reply holding an outcome code and description plus the person's details: name, gender,
        ''' dob, contact fields, address parts and a photoGraph string. XmlSerializer fills every
        ''' member from the reply XML through the setters. An element that is marked xsi:nil or is
        ''' missing leaves its property as Nothing, so readers should test each field for Nothing
        ''' before using it.
        ''' </summary>
        Private agencyCodeField As String
        
        Private careOfField As String
        
        Private districtField As String
        
        Private dobField As String
        
        Private emailField As String
        
        Private genderField As String
        
        Private houseIdentifierField As String
        
        Private landmarkField As String
        
        Private localityField As String
        
        Private nameField As String
        
        Private phoneNoField As String
        
        ''' <summary>
        ''' The photograph arrives as one string. This class neither decodes nor checks it, so
        ''' turning it into an image is left to the code that reads the response.
        ''' </summary>
        Private photoGraphField As String
        
        Private pinCodeField As String
        
        Private postOfficeNameField As String
        
        ''' <summary>
        ''' responseCode and responseDesc are strings. This class gives no meaning to any particular
        ''' code, so the test for success belongs to the caller.
        ''' </summary>
        Private responseCodeField As String
        
        Private responseDescField As String
        
        Private stateField As String
        
        Private streetField As String
        
        Private subDistrictField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        Private villageTownCityField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property careOf() As String
            Get
                Return Me.careOfField
            End Get
            Set
                Me.careOfField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property district() As String
            Get
                Return Me.districtField
            End Get
            Set
                Me.districtField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dob() As String
            Get
                Return Me.dobField
            End Get
            Set
                Me.dobField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property gender() As String
            Get
                Return Me.genderField
            End Get
            Set
                Me.genderField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property houseIdentifier() As String
            Get
                Return Me.houseIdentifierField
            End Get
            Set
                Me.houseIdentifierField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property landmark() As String
            Get
                Return Me.landmarkField
            End Get
            Set
                Me.landmarkField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property locality() As String
            Get
                Return Me.localityField
            End Get
            Set
                Me.localityField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property phoneNo() As String
            Get
                Return Me.phoneNoField
            End Get
            Set
                Me.phoneNoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property photoGraph() As String
            Get
                Return Me.photoGraphField
            End Get
            Set
                Me.photoGraphField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pinCode() As String
            Get
                Return Me.pinCodeField
            End Get
            Set
                Me.pinCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property postOfficeName() As String
            Get
                Return Me.postOfficeNameField
            End Get
            Set
                Me.postOfficeNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property responseCode() As String
            Get
                ' A reply whose XML has no responseCode element leaves this property as Nothing,
                ' not an empty string. A check such as responseCode = "x" then compares against
                ' Nothing.
                Return Me.responseCodeField
            End Get
            Set
                Me.responseCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property responseDesc() As String
            Get
                Return Me.responseDescField
            End Get
            Set
                Me.responseDescField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property street() As String
            Get
                Return Me.streetField
            End Get
            Set
                Me.streetField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property subDistrict() As String
            Get
                Return Me.subDistrictField
            End Get
            Set
                Me.subDistrictField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property villageTownCity() As String
            Get
                Return Me.villageTownCityField
            End Get
            Set
                ' When a reply is deserialized, each setter receives the element's text unchanged.
                ' An element that is present but empty gives "", which is distinct from the
                ' Nothing produced by a nil or missing element.
                Me.villageTownCityField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://auarequest.webservice.prisavo.com/xsd")>  _
    Public Class ValidateIRIS
        
        ''' <summary>
        ''' Iris version of ValidateFP, with irisBioData and irisBioPosition in place of the finger
        ''' pair and the same XmlType namespace. A caller choosing between finger and iris fills one
        ''' class or the other, with the same three common fields.
        ''' </summary>
        Private agencyCodeField As String
        
        Private irisBioDataField As String
        
        Private irisBioPositionField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property irisBioData() As String
            Get
                Return Me.irisBioDataField
            End Get
            Set
                ' Like the finger captures, the iris data is opaque text here. Any encoding must
                ' already be applied before the string is assigned.
                Me.irisBioDataField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property irisBioPosition() As String
            Get
                Return Me.irisBioPositionField
            End Get
            Set
                Me.irisBioPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://auaresponse.common.webservice.prisavo.com/xsd")>  _
    Public Class ValidateResponse
        
        ''' <summary>
        ''' Minimal reply with only responseCode, responseDesc and transactionId. It has no uid or
        ''' agencyCode, so a caller that needs them must keep them from its request.
        ''' validatewithUIDandNameCompletedEventArgs.Result returns this type. Like every data class
        ''' here, it relies on the implicit parameterless constructor that XmlSerializer needs to
        ''' create instances, so adding a constructor with parameters also requires declaring a
        ''' parameterless one.
        ''' </summary>
        Private responseCodeField As String
        
        Private responseDescField As String
        
        Private transactionIdField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property responseCode() As String
            Get
                Return Me.responseCodeField
            End Get
            Set
                Me.responseCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property responseDesc() As String
            Get
                Return Me.responseDescField
            End Get
            Set
                Me.responseDescField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                ' This echoed transactionId is the only field in this reply that links it back to
                ' the request that produced it.
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://demoauthenticationwithuidname.webservice.prisavo.com/xsd")>  _
    Public Class Demoauthwithuidname
        
        ''' <summary>
        ''' Reduced form of DemoAuthwithall: only the name and its match-strategy pair plus the
        ''' three common fields, under its own XmlType namespace. Its property names match the
        ''' corresponding DemoAuthwithall ones, so values can be copied across by name.
        ''' </summary>
        Private agencyCodeField As String
        
        Private nameField As String
        
        Private nameMatchStrategyField As String
        
        Private nameMatchStrategyValueField As String
        
        Private transactionIdField As String
        
        Private uidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property agencyCode() As String
            Get
                Return Me.agencyCodeField
            End Get
            Set
                Me.agencyCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property nameMatchStrategy() As String
            Get
                Return Me.nameMatchStrategyField
            End Get
            Set
                Me.nameMatchStrategyField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property nameMatchStrategyValue() As String
            Get
                Return Me.nameMatchStrategyValueField
            End Get
            Set
                Me.nameMatchStrategyValueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property uid() As String
            Get
                Return Me.uidField
            End Get
            Set
                Me.uidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://biobestfingerdetection.webservice.prisavo.com/xsd")>  _
    Public Class ValidateBFDResponse
        
        ''' <summary>
        ''' Reply for the ten-finger request. It shares BioBFDRequest's XmlType namespace and
        ''' returns one fingerPosition and a fingerRank, along with the usual code, description and
        ''' transaction id. checkBestFingerCompletedEventArgs.Result returns this type.
        ''' </summary>
        Private fingerPositionField As String
        
        ''' <summary>
        ''' The rank is text, so comparing ranks numerically requires parsing by the caller.
        ''' Compared as strings, "10" sorts before "9".
        ''' </summary>
        Private fingerRankField As String
        
        Private responseCodeField As String
        
        Private responseDescField As String
        
        Private transactionIdField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property fingerPosition() As String
            Get
                ' fingerPosition is returned as a string in whatever form the service uses. It can
                ' be passed back into a request's position field unchanged, with no conversion
                ' here.
                Return Me.fingerPositionField
            End Get
            Set
                Me.fingerPositionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property fingerRank() As String
            Get
                Return Me.fingerRankField
            End Get
            Set
                Me.fingerRankField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property responseCode() As String
            Get
                Return Me.responseCodeField
            End Get
            Set
                Me.responseCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property responseDesc() As String
            Get
                Return Me.responseDescField
            End Get
            Set
                Me.responseDescField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class checkBestFingerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw outputs of the asynchronous call. Result reads only element 0, as the
        ''' reply object.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create these arguments. exception, cancelled
        ''' and userState go to AsyncCompletedEventArgs, which exposes them as Error, Cancelled and
        ''' UserState. userState is the token supplied when the call was started, which lets a
        ''' handler tell concurrent calls apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base state is set first because Result depends on the Error and Cancelled values
            ' it records.
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as passed in, so the outputs are the ones produced
            ' when the call completed.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateBFDResponse
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' the call failed, or an InvalidOperationException when it was cancelled. A reply
                ' is therefore returned only from a call that completed normally.
                Me.RaiseExceptionIfNecessary
                ' CType converts element 0 to the reply type. A Nothing element yields Nothing,
                ' and an object of another type raises InvalidCastException, so index 0 must hold
                ' a ValidateBFDResponse or Nothing.
                Return CType(Me.results(0),ValidateBFDResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class validatewithUIDandNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as checkBestFingerCompletedEventArgs. Element 0 of this array is read as a
        ''' ValidateResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can construct this object. The three base arguments decide
        ''' whether Result later returns a reply or throws.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The stored array is read again on every access to Result, and nothing caches the
            ' cast value.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ValidateResponse
            Get
                ' A handler should read Result only after checking Error and Cancelled, or inside
                ' a Try block, because this call throws on either condition.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is Nothing, the handler receives Nothing. Callers then have no
                ' responseCode to inspect and must handle that case before reading fields.
                Return CType(Me.results(0),ValidateResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class geteKYCInfowithIRISCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Event data for a call whose reply is a GeteKYCResponse. The results array and the base
        ''' state follow the same pattern as the two classes above.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The parameters are passed through without checks. A Nothing results array is accepted
        ''' here and only matters once Result indexes it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GeteKYCResponse
            Get
                ' This check runs on every read of Result, so repeated reads after a failure throw
                ' each time rather than only on the first read.
                Me.RaiseExceptionIfNecessary
                ' The cast returns the same GeteKYCResponse object on each read. Changes a handler
                ' makes to its properties are visible to any other code that reads Result from
                ' this event data.
                Return CType(Me.results(0),GeteKYCResponse)
            End Get
        End Property
    End Class
End Namespace
