' Stand-in for Office's smart tag type library (Microsoft.Office.Interop.SmartTag): the interfaces
' that smart tags and smart documents implement, with the members that they implement, and the
' host's side of them, a property bag and a recognizer site that records each tag committed.
Namespace Microsoft.Office.Interop.SmartTag

    Public Enum IF_TYPE
        IF_TYPE_CELL = 1
    End Enum

    ''' <summary>
    ''' The library has many more control types, and its RADIOGROUP and TEXTBOX don't follow HELPURL
    ''' as they do here, so the numbers differ from code built against it.
    ''' </summary>
    Public Enum C_TYPE
        C_TYPE_LINK = 1
        C_TYPE_HELP
        C_TYPE_HELPURL
        C_TYPE_RADIOGROUP
        C_TYPE_TEXTBOX
    End Enum

    ''' <summary>
    ''' Empty here, while the library's ISmartTagProperties has Read and Write among its members, so
    ''' a tag's properties can be neither read nor written through this interface.
    ''' </summary>
    Public Interface ISmartTagProperties
    End Interface

    ''' <summary>
    ''' Only Read and Write are declared, while the library's interface also gives its entries by
    ''' count and index.
    ''' </summary>
    Public Interface ISmartDocProperties
        Sub Write(Key As String, Value As String)
        Function Read(Key As String) As String
    End Interface

    ''' <summary>
    ''' Empty here, unlike the library, where the list hands out the tokens of the text.
    ''' </summary>
    Public Interface ISmartTagTokenList
    End Interface

    ''' <summary>
    ''' Empty here, unlike the library, whose first site also has GetNewPropertyBag and
    ''' CommitSmartTag.
    ''' </summary>
    Public Interface ISmartTagRecognizerSite
    End Interface

    Public Interface ISmartTagRecognizerSite2
        Function GetNewPropertyBag() As ISmartTagProperties
        Sub CommitSmartTag(SmartTagName As String, Start As Integer, Length As Integer, Properties As ISmartTagProperties)
    End Interface

    Public Interface ISmartTagRecognizer
        ReadOnly Property Name(LocaleID As Integer) As String
        ReadOnly Property Desc(LocaleID As Integer) As String
        ReadOnly Property ProgId As String
        ReadOnly Property SmartTagCount As Integer
        ReadOnly Property SmartTagDownloadURL(SmartTagID As Integer) As String
        ReadOnly Property SmartTagName(SmartTagID As Integer) As String
        Sub Recognize(Text As String, DataType As IF_TYPE, LocaleID As Integer, RecognizerSite As ISmartTagRecognizerSite)
    End Interface

    Public Interface ISmartTagRecognizer2
        ReadOnly Property PropertyPage(SmartTagID As Integer, LocaleID As Integer) As Boolean
        Sub DisplayPropertyPage(SmartTagID As Integer, LocaleID As Integer)
        Sub Recognize2(Text As String, DataType As IF_TYPE, LocaleID As Integer, RecognizerSite2 As ISmartTagRecognizerSite2,
                       ApplicationName As String, TokenList As ISmartTagTokenList)
        Sub SmartTagInitialize(ApplicationName As String)
    End Interface

    Public Interface ISmartTagAction
        ReadOnly Property Name(LocaleID As Integer) As String
        ReadOnly Property Desc(LocaleID As Integer) As String
        ReadOnly Property ProgId As String
        ReadOnly Property SmartTagCaption(SmartTagID As Integer, LocaleID As Integer) As String
        ReadOnly Property SmartTagCount As Integer
        ReadOnly Property SmartTagName(SmartTagID As Integer) As String
        ReadOnly Property VerbCaptionFromID(VerbID As Integer, ApplicationName As String, LocaleID As Integer) As String
        ReadOnly Property VerbCount(SmartTagName As String) As Integer
        ReadOnly Property VerbID(SmartTagName As String, VerbIndex As Integer) As Integer
        ReadOnly Property VerbNameFromID(VerbID As Integer) As String
        Sub InvokeVerb(VerbID As Integer, ApplicationName As String, Target As Object, Properties As ISmartTagProperties,
                       Text As String, Xml As String)
    End Interface

    Public Interface ISmartTagAction2
        ReadOnly Property IsCaptionDynamic(VerbID As Integer, ApplicationName As String, LocaleID As Integer) As Boolean
        ReadOnly Property ShowSmartTagIndicator(VerbID As Integer, ApplicationName As String, LocaleID As Integer) As Boolean
        ReadOnly Property VerbCaptionFromID2(VerbID As Integer, ApplicationName As String, LocaleID As Integer,
                                             Properties As ISmartTagProperties, Text As String, Xml As String,
                                             Target As Object) As String
        Sub InvokeVerb2(VerbID As Integer, ApplicationName As String, Target As Object, Properties As ISmartTagProperties,
                        Text As String, Xml As String, LocaleID As Integer)
        Sub SmartTagInitialize(ApplicationName As String)
    End Interface

    Public Interface ISmartDocument
        Sub SmartDocInitialize(ApplicationName As String, Document As Object, SolutionPath As String, SolutionRegKeyRoot As String)
        ReadOnly Property SmartDocXmlTypeCount As Integer
        ReadOnly Property SmartDocXmlTypeName(XMLTypeID As Integer) As String
        ReadOnly Property SmartDocXmlTypeCaption(XMLTypeID As Integer, LocaleID As Integer) As String
        ReadOnly Property ControlCount(XMLTypeName As String) As Integer
        ReadOnly Property ControlID(XMLTypeName As String, ControlIndex As Integer) As Integer
        ReadOnly Property ControlTypeFromID(ControlID As Integer, ApplicationName As String, LocaleID As Integer) As C_TYPE
        ReadOnly Property ControlNameFromID(ControlID As Integer) As String
        ReadOnly Property ControlCaptionFromID(ControlID As Integer, ApplicationName As String, LocaleID As Integer,
                                               Text As String, Xml As String, Target As Object) As String
        Sub PopulateHelpContent(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                                Xml As String, Target As Object, Props As ISmartDocProperties, ByRef Content As String)
        Sub PopulateImage(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                          Xml As String, Target As Object, Props As ISmartDocProperties, ByRef ImageSrc As String)
        Sub ImageClick(ControlID As Integer, ApplicationName As String, Target As Object, Text As String, Xml As String,
                       LocaleID As Integer, XCoordinate As Integer, YCoordinate As Integer)
        Sub PopulateCheckbox(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                             Xml As String, Target As Object, Props As ISmartDocProperties, ByRef Checked As Boolean)
        Sub OnCheckboxChange(ControlID As Integer, Target As Object, Checked As Boolean)
        Sub PopulateListOrComboContent(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                                       Xml As String, Target As Object, Props As ISmartDocProperties, ByRef List As Array,
                                       ByRef Count As Integer, ByRef InitialSelected As Integer)
        Sub OnListOrComboSelectChange(ControlID As Integer, Target As Object, Selected As Integer, Value As String)
        Sub PopulateRadioGroup(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                               Xml As String, Target As Object, Props As ISmartDocProperties, ByRef List As Array,
                               ByRef Count As Integer, ByRef InitialSelected As Integer)
        Sub OnRadioGroupSelectChange(ControlID As Integer, Target As Object, Selected As Integer, Value As String)
        Sub PopulateTextboxContent(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                                   Xml As String, Target As Object, Props As ISmartDocProperties, ByRef Value As String)
        Sub OnTextboxContentChange(ControlID As Integer, Target As Object, Value As String)
        Sub PopulateActiveXProps(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                                 Xml As String, Target As Object, Props As ISmartDocProperties,
                                 ActiveXPropBag As ISmartDocProperties)
        Sub PopulateDocumentFragment(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                                     Xml As String, Target As Object, Props As ISmartDocProperties,
                                     ByRef DocumentFragment As String)
        Sub PopulateOther(ControlID As Integer, ApplicationName As String, LocaleID As Integer, Text As String,
                          Xml As String, Target As Object, Props As ISmartDocProperties)
        Sub InvokeControl(ControlID As Integer, ApplicationName As String, Target As Object, Text As String,
                          Xml As String, LocaleID As Integer)
        Sub OnPaneUpdateComplete(Target As Object)
    End Interface

    ''' <summary>Host side: the property bag that Office hands to smart tags and smart documents.</summary>
    Public Class PropertyBag
        Implements ISmartDocProperties, ISmartTagProperties

        Private ReadOnly Values As New Dictionary(Of String, String)

        Public Sub Write(Key As String, Value As String) Implements ISmartDocProperties.Write
            Values(Key) = Value
        End Sub

        ''' <summary>Nothing when the key was never written.</summary>
        Public Function Read(Key As String) As String Implements ISmartDocProperties.Read
            Return If(Values.ContainsKey(Key), Values(Key), Nothing)
        End Function
    End Class

    ''' <summary>Host side: the site that a recognizer commits its tags to; it records each one.</summary>
    Public Class RecognizerSite
        Implements ISmartTagRecognizerSite2

        Public ReadOnly Committed As New List(Of (Name As String, Start As Integer, Length As Integer, Properties As ISmartTagProperties))

        Public Function GetNewPropertyBag() As ISmartTagProperties Implements ISmartTagRecognizerSite2.GetNewPropertyBag
            Return New PropertyBag()
        End Function

        Public Sub CommitSmartTag(SmartTagName As String, Start As Integer, Length As Integer, Properties As ISmartTagProperties) _
            Implements ISmartTagRecognizerSite2.CommitSmartTag
            Committed.Add((SmartTagName, Start, Length, Properties))
        End Sub
    End Class

End Namespace
