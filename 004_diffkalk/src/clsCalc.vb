' Supplies the Office smart document task pane for a differential-calculation workbook by
' implementing ISmartDocument over COM. The host first reads the number of XML type names and
' fetches them by index 1 to 4. For each type it reads a control count and gets control IDs by
' adding a per-type offset (0, 100, 200 or 300) to the 1-based control index. Every later callback
' switches on those IDs to pick a type, caption, help content, radio list or action.
' SmartDocInitialize stores the solution folder that the help and invoke callbacks join with file
' names, so it must run before them.
Option Explicit On 

Imports Microsoft.Office.Interop.SmartTag

''' <summary>
''' COM clients find this class by this ProgId and class GUID, so changing either one stops it from
''' matching its COM registration.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsCalcNET.clsCalc"), _
 System.Runtime.InteropServices.Guid("1B3AD23D-07C9-42d6-AAE6-8FA057C24CFB")> _
Public Class clsCalc
    Implements ISmartDocument

    '------------------------------------------------------------------------------  
    'Store the XML type name in a string constant
    '------------------------------------------------------------------------------  
    Private Const cstrDefaultTypeName As String = "http://schemas.microsoft.com/office/smartdocuments/2003#default"
    ''' <summary>
    ''' Each type name is built as a namespace, then "#", then an element name. Input elements and
    ''' output elements use separate namespaces.
    ''' </summary>
    Private Const cstrInputNamespace As String = "http://www.smartdoc-author.example/diffkalkinput"
    Private Const cstrOutputNamespace As String = "http://www.smartdoc-author.example/diffkalkoutput"
    ''' <summary>
    ''' ControlCount and ControlID compare these strings with Select Case. Option Compare is not
    ''' set, so the comparison is binary and case-sensitive. The host must pass exactly these
    ''' strings, or the type gets 0 controls.
    ''' </summary>
    Private Const cstrTypeNameInputProduktID As String = cstrInputNamespace & "#ProduktID"
    Private Const cstrTypeNameInputLieferrabatt As String = cstrInputNamespace & "#Lieferrabatt"
    Private Const cstrTypeNameOutputProduktID As String = cstrOutputNamespace & "#ProduktID"

    ' Number of DataTypeName items being returned   
    Private Const cintNumberOfTypeNames As Int16 = 4

    ''' <summary>
    ''' Holds the solution folder with a trailing backslash. SmartDocInitialize sets it once.
    ''' PopulateHelpContent and InvokeControl put it in front of every file name they use.
    ''' </summary>
    Private strSolutionDir As String

    '*************************************************************************************
    'Implementation of the ISmartDocument interface
    '*************************************************************************************

    '------------------------------------------------------------------------------
    ' Not used 
    '------------------------------------------------------------------------------
    Private Sub OnPaneUpdateComplete(ByVal Target As Object) _
    Implements ISmartDocument.OnPaneUpdateComplete

    End Sub

    '------------------------------------------------------------------------------
    ' Not used
    '------------------------------------------------------------------------------
    Private Sub PopulateOther(ByVal ControlID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As Microsoft.Office.Interop.SmartTag.ISmartDocProperties) Implements ISmartDocument.PopulateOther

    End Sub

    '------------------------------------------------------------------------------
    ' This method is called on document open 
    '------------------------------------------------------------------------------
    Private Sub SmartDocInitialize(ByVal ApplicationName As String, ByVal Document As Object, ByVal SolutionPath As String, ByVal SolutionRegKeyRoot As String) Implements ISmartDocument.SmartDocInitialize

        ' Adjust Solution Paths
        strSolutionDir = SolutionPath + "\"

    End Sub

    '------------------------------------------------------------------------------
    ' Return the number of type names supported by this custom control 
    '------------------------------------------------------------------------------
    Private ReadOnly Property SmartDocXmlTypeCount() As Integer _
    Implements ISmartDocument.SmartDocXmlTypeCount
        Get
            ' Must equal the number of Case branches in SmartDocXmlTypeName and
            ' SmartDocXmlTypeCaption. The host asks for IDs 1 up to this count.
            Return cintNumberOfTypeNames
        End Get
    End Property

    '------------------------------------------------------------------------------  
    ' Return XMLTypeName associated with an XMLTypeID  
    '------------------------------------------------------------------------------  
    Private ReadOnly Property SmartDocXmlTypeName(ByVal XMLTypeID As Int32) As String _
    Implements ISmartDocument.SmartDocXmlTypeName
        Get
            ' Type IDs are 1-based. ID 1 is the default smart document type and IDs 2 to 4 are the
            ' three element types. Any other ID matches no case, so the property returns Nothing.
            Select Case XMLTypeID
                Case 1
                    Return cstrDefaultTypeName
                Case 2
                    Return cstrTypeNameInputProduktID
                Case 3
                    Return cstrTypeNameInputLieferrabatt
                Case 4
                    Return cstrTypeNameOutputProduktID
            End Select
        End Get
    End Property

    '------------------------------------------------------------------------------  
    ' Return XML namespace description 
    '------------------------------------------------------------------------------  
    Private ReadOnly Property SmartDocXmlTypeCaption(ByVal XMLTypeID As Int32, ByVal LocaleID As Integer) As String _
    Implements ISmartDocument.SmartDocXmlTypeCaption
        Get
            ' Uses the same 1 to 4 numbering as SmartDocXmlTypeName, so each caption labels the
            ' type name with the same ID.
            Select Case XMLTypeID
                Case 1
                    Return "Differenzkalkulation"
                Case 2
                    Return "Information zur ProduktID"
                Case 3
                    Return "Lieferrabatte"
                Case 4
                    Return "Output"
            End Select
        End Get
    End Property

    '------------------------------------------------------------------------------  
    ' Return the number of controls associated with an XMLTypeName  
    '------------------------------------------------------------------------------  
    Private ReadOnly Property ControlCount(ByVal XMLTypeName As String) As Int32 _
    Implements ISmartDocument.ControlCount
        Get
            ' These counts set how many control indexes ControlID is asked for. The default type
            ' yields IDs 1 to 5, the ProduktID input type 101 and 102, the discount type 201, and
            ' the output type 301. Raising a count means adding the matching cases in
            ' ControlTypeFromID and ControlCaptionFromID.
            Select Case XMLTypeName
                Case cstrDefaultTypeName
                    Return 5
                Case cstrTypeNameInputProduktID
                    Return 2
                Case cstrTypeNameInputLieferrabatt
                    Return 1
                Case cstrTypeNameOutputProduktID
                    Return 1
                Case Else
                    ' Unknown XML type, return no smart tags
                    Return 0
            End Select
        End Get
    End Property

    '------------------------------------------------------------------------------  
    ' Return ControlID associated with a combination of XMLTypeName and ControlIndex 'Index of child element Variabilität im typename Schema
    'diese Funktion wird immer aufgrufen, wenn ein Element im Formular geklickt wird und gibt die ID von diesem Element zurück
    '------------------------------------------------------------------------------  
    Private ReadOnly Property ControlID(ByVal XMLTypeName As String, ByVal ControlIndex As Int32) As Int32 _
    Implements ISmartDocument.ControlID
        Get

            ' The offset keeps the ID ranges of the types apart while each type has fewer than 100
            ' controls. For example, the second control of the input ProduktID type gets 100 + 2 =
            ' 102, which is the textbox.
            Select Case XMLTypeName
                Case cstrDefaultTypeName
                    Return ControlIndex
                Case cstrTypeNameInputProduktID
                    Return 100 + ControlIndex

                Case cstrTypeNameInputLieferrabatt
                    Return 200 + ControlIndex

                Case cstrTypeNameOutputProduktID
                    Return 300 + ControlIndex

                Case Else
                    ' Unknown XML type, return no smart tags
                    Return 0
                End Select

        End Get
    End Property

    '------------------------------------------------------------------------------  
    ' Return ControlType for a ControlID  
    '------------------------------------------------------------------------------ 
    Public ReadOnly Property ControlTypeFromID(ByVal ControlID As Integer, _
    ByVal ApplicationName As String, ByVal LocaleID As Integer) As _
    Microsoft.Office.Interop.SmartTag.C_TYPE _
    Implements ISmartDocument.ControlTypeFromID
        Get

            ' Each ID produced by ControlID under the counts in ControlCount has a case here. IDs
            ' 1 to 4 and 301 are links, which InvokeControl handles when clicked.
            Select Case ControlID
                Case 1, 2, 3, 4
                    Return Microsoft.Office.Interop.SmartTag.C_TYPE.C_TYPE_LINK
                Case 5
                    Return Microsoft.Office.Interop.SmartTag.C_TYPE.C_TYPE_HELPURL
                Case 101
                    Return Microsoft.Office.Interop.SmartTag.C_TYPE.C_TYPE_HELP
                Case 102
                    Return Microsoft.Office.Interop.SmartTag.C_TYPE.C_TYPE_TEXTBOX
                Case 201
                    Return Microsoft.Office.Interop.SmartTag.C_TYPE.C_TYPE_RADIOGROUP
                Case 301
                    Return Microsoft.Office.Interop.SmartTag.C_TYPE.C_TYPE_LINK
            End Select

        End Get
    End Property

    '------------------------------------------------------------------------------ 
    ' Name for Control
    '------------------------------------------------------------------------------ 
    Private ReadOnly Property ControlNameFromID(ByVal ControlID As Integer) As String _
    Implements ISmartDocument.ControlNameFromID
        Get
            ' Each name includes the numeric ID, so it is as unique as the ID. For example,
            ' control 201 is named "diffkalk201".
            Return "diffkalk" & CStr(ControlID)
        End Get
    End Property

    ''' <summary>
    ''' Captions use the same IDs as ControlTypeFromID, so each visible label belongs to the control
    ''' type chosen there. IDs without a case return Nothing.
    ''' </summary>
    Private ReadOnly Property ControlCaptionFromID(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal bstrText As String, ByVal bstrXML As String, ByVal Target As Object) As String _
    Implements ISmartDocument.ControlCaptionFromID
        Get
            Select Case ControlID
                Case 1
                    Return "Videoanlage"
                Case 2
                    Return "Fehlerbeispiel"
                Case 3
                    Return "Löschen"
                Case 4
                    Return "Exportieren"
                Case 5
                    Return "Hilfetext"
                Case 101
                    Return "Hilfe zur ProduktID"
                Case 102
                    Return "ProduktID eingeben:"
                Case 201
                    Return "Lieferrabatt wählen:"
                Case 301
                    Return "Des Autors Homepage"
            End Select
        End Get
    End Property

    Private Sub PopulateHelpContent(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef Content As String) Implements ISmartDocument.PopulateHelpContent

        ' Control 5 is the help URL type, so its content is the path of an HTML file in the
        ' solution folder. It also writes the property ExpandHelp with the value "False" into
        ' Props. Control 101 is the inline help type, so its content is the HTML markup itself.
        Select Case ControlID
            Case 5
                Content = strSolutionDir & "Hilfe.htm"
                Props.Write("ExpandHelp", "False")
            Case 101
                Content = "<html><body>erklärender Hilfetext zur ProduktID, die zweimal da ist.</body></html>"
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' Image for Control
    '------------------------------------------------------------------------------   
    Private Sub PopulateImage(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef ImageSrc As String) Implements ISmartDocument.PopulateImage
        ' No control ID has a case here, so ImageSrc keeps whatever value the host passed in.
        Select Case ControlID

        End Select
    End Sub
    '------------------------------------------------------------------------------
    ' Image for Control Click
    '------------------------------------------------------------------------------   
    Private Sub OnImageClick(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal Target As Object, ByVal Text As String, ByVal Xml As String, ByVal LocaleID As Int32, ByVal XCoordinate As Int32, ByVal YCoordinate As Int32) Implements ISmartDocument.ImageClick
        Select Case ControlID
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' Checkbox for Control
    '------------------------------------------------------------------------------   
    Private Sub PopulateCheckbox(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef Checked As Boolean) Implements ISmartDocument.PopulateCheckbox
        ' No control ID has a case here, so Checked keeps the value the host passed in.
        Select Case ControlID
        End Select
    End Sub
    '------------------------------------------------------------------------------
    ' Checkbox for Control Checked/Unchecked
    '------------------------------------------------------------------------------  
    Private Sub OnCheckboxChange(ByVal ControlID As Int32, ByVal Target As Object, ByVal Checked As Boolean) Implements ISmartDocument.OnCheckboxChange
        Select Case ControlID
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' Combobox Content for Control
    '------------------------------------------------------------------------------  
    Private Sub PopulateListOrComboContent(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef List As System.Array, ByRef Count As Int32, ByRef InitialSelected As Int32) Implements ISmartDocument.PopulateListOrComboContent
        ' No control ID has a case here, so List, Count and InitialSelected are returned as the
        ' host passed them.
        Select Case ControlID
        End Select
    End Sub

    '-----------------------------------------------------------------------------
    ' Combobox Selected Item
    '------------------------------------------------------------------------------
    Private Sub OnListOrComboSelectChange(ByVal ControlID As Int32, ByVal Target As Object, ByVal Selected As Int32, ByVal Value As String) Implements ISmartDocument.OnListOrComboSelectChange
        Select Case ControlID
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' RadioGroup Content for Control 201 Lieferrabatt wählen:
    '------------------------------------------------------------------------------
    Private Sub PopulateRadioGroup(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef List As System.Array, ByRef Count As Int32, ByRef InitialSelected As Int32) Implements ISmartDocument.PopulateRadioGroup
        ' Only the discount radio group 201 is filled. Count tells the host how many entries to
        ' read, and entries are written from index 1 up to index 5. For example, "10%" is entry 3.
        ' InitialSelected is left as passed.
        Select Case ControlID
            Case 201
                Count = 5
                List(1) = " 0%"
                List(2) = " 5%"
                List(3) = "10%"
                List(4) = "15%"
                List(5) = "20%"
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' RadioGroup Selected Item
    '------------------------------------------------------------------------------
    Private Sub OnRadioGroupSelectChange(ByVal ControlID As Int32, ByVal Target As Object, ByVal Selected As Int32, ByVal Value As String) Implements ISmartDocument.OnRadioGroupSelectChange
        ' OnRadioGroupSelectChange is the handler for the discount group that PopulateRadioGroup
        ' fills.
        Select Case ControlID
            Case 201
                ' Target is typed Object, so this assignment is late-bound and needs Option Strict
                ' to be off, which is the default here. The value the host passes for the chosen
                ' entry replaces the target's current value.
                Target.value = Value
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' Not used
    '------------------------------------------------------------------------------  
    Private Sub OnRadioSelectChange(ByVal ControlID As Int32, ByVal Target As Object, ByVal Selected As Int32, ByVal Value As String)
        ' This Sub has no Implements clause, so the interface never calls it. Radio group changes
        ' arrive through OnRadioGroupSelectChange instead.
        Select Case ControlID
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' Textbox Content for Control102 Eingabe der ProduktID
    '------------------------------------------------------------------------------
    Private Sub PopulateTextboxContent(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef Value As String) Implements ISmartDocument.PopulateTextboxContent
        ' No control ID has a case here, so the textbox for control 102 starts with whatever Value
        ' the host passed in.
        Select Case ControlID
        End Select
    End Sub

    '------------------------------------------------------------------------------
    ' Textbox Selected Item
    '------------------------------------------------------------------------------
    Private Sub OnTextboxContentChange(ByVal ControlID As Int32, ByVal Target As Object, ByVal Value As String) Implements ISmartDocument.OnTextboxContentChange
        ' Only the ProduktID textbox 102 is handled. Changes to any other textbox ID are ignored.
        Select Case ControlID
            Case 102
                ' The late-bound assignment writes the typed ProduktID straight into the target's
                ' Value, with no parsing or checking.
                Target.Value = Value
        End Select
    End Sub

    '------------------------------------------------------------------------------ 
    ' Not used De-implemented in O2003.
    '------------------------------------------------------------------------------
    Private Sub PopulateActiveXProps(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByVal ActiveXPropBag As ISmartDocProperties) Implements ISmartDocument.PopulateActiveXProps
        ' No control ID has a case here, so ActiveXPropBag is left unchanged.
        Select Case ControlID

        End Select
    End Sub

    '------------------------------------------------------------------------------ 
    ' Document Fragment for Control
    '------------------------------------------------------------------------------
    Private Sub PopulateDocumentFragment(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal LocaleID As Int32, ByVal Text As String, ByVal Xml As String, ByVal Target As Object, ByVal Props As ISmartDocProperties, ByRef DocumentFragment As String) Implements ISmartDocument.PopulateDocumentFragment
        ' No control ID has a case here, so DocumentFragment keeps the value the host passed in.
        Select Case ControlID
        End Select
    End Sub

    '------------------------------------------------------------------------------ 
    ' Invoke Control
    '------------------------------------------------------------------------------
    Private Sub InvokeControl(ByVal ControlID As Int32, ByVal ApplicationName As String, ByVal Target As Object, ByVal Text As String, ByVal Xml As String, ByVal LocaleID As Int32) Implements ISmartDocument.InvokeControl

        ' Used only by control 301. It stays unset for all other IDs.
        Dim objIE As Object

        ' Perform Relevant Function based on Invoke Control Event
        Select Case ControlID
            ' IDs 1 to 4 are the links of the default type and 301 is the output link. The other
            ' IDs are not links, so they never reach this switch with an action.
            Case 1 'Videoanlage einfügen
                ' Imports a sample data file into the XML map named "inputData_Zuordnung". The
                ' True argument is the Excel overwrite flag, so the imported data replaces what
                ' the map held.
                Target.XmlMaps("inputData_Zuordnung").Import(strSolutionDir & "inputVideoanlage.xml", True)
            Case 2 'Fehlerbeispiel einfügen
                ' Uses the same map and overwrite import as control 1, but loads the example file
                ' for the error case.
                Target.XmlMaps("inputData_Zuordnung").Import(strSolutionDir & "Fehlerbeispiel.xml", True)
            Case 3 'Alle Eingaben löschen
                ' Clears the inputs by importing a reset file over the whole input map, rather
                ' than clearing cells one by one.
                Target.XmlMaps("inputData_Zuordnung").Import(strSolutionDir & "inputReset.xml", True)
            Case 4 'Output exportieren
                ' Writes the output map to a fixed file in the solution folder, and the True
                ' argument replaces an existing file. The message box appears only after Export
                ' returns. If Export raises an error, the error propagates and no message is
                ' shown.
                Target.XmlMaps("outputData_Zuordnung").Export(strSolutionDir & "outputBeispiel.xml", True)
                MsgBox("Export durchgeführt.")
            Case 301 'Des Autors Homepage
                ' Creates a browser through COM automation by ProgID. It navigates first and only
                ' then makes the window visible.
                objIE = CreateObject("Internetexplorer.Application")
                objIE.navigate2("http://www.smartdoc-author.example")
                objIE.visible = True
        End Select

    End Sub


End Class
