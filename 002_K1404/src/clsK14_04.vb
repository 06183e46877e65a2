' Supplies an Office smart-document task pane for a workbook whose XML elements come from two
' custom namespaces, plus the default type from the smart-document schema. Office first reads
' SmartDocXmlTypeCount, the type names and their captions. Then, for each type, it reads
' ControlCount and ControlID, and builds the pane from ControlTypeFromID, the caption members and
' the Populate methods. Control IDs encode the type in the hundreds and the position in the units,
' so every Select Case on IDs must agree with ControlID and ControlCount. User clicks reach
' InvokeControl and OnRadioGroupSelectChange, which import XML files into a workbook map or write
' rates into the target cell. SmartDocInitialize must run first, because the help page and import
' paths are built from the folder it stores.
Imports Microsoft.Office.Interop.SmartTag

''' <summary>
''' Office talks to the instance only through ISmartDocument; all members but ControlTypeFromID are
''' Private, so other code cannot call them directly.
''' </summary>
Public Class clsK14_04
    Implements ISmartDocument

    ''' <summary>
    ''' Each type name is a namespace, then "#", then an element name. ControlCount and ControlID
    ''' compare these full strings exactly, so editing a namespace here changes which mapped
    ''' elements get controls.
    ''' </summary>
    Const cstrInputNamespace As String = "www.author.example/xlRezepteNETinput"
    Const cstrProzenteNamespace As String = "www.author.example/xlRezepteNETprozente"

    ''' <summary>
    ''' The schema's default type has XML type ID 1 and no offset in ControlID, so its single
    ''' control gets ID 1.
    ''' </summary>
    Const cstrDefaultTypeName As String = _
          "http://schemas.microsoft.com/office/smartdocuments/2003#default"

    ''' <summary>
    ''' The three order-input elements share one namespace; their controls use offsets 100, 200 and
    ''' 300 in ControlID.
    ''' </summary>
    Const cstrTypeNameArtNr As String = _
          cstrInputNamespace & "#ArtNr"
    Const cstrTypeNameAnzahl As String = _
          cstrInputNamespace & "#Anzahl"
    Const cstrTypeNameEinzelpreis As String = _
          cstrInputNamespace & "#Einzelpreis"

    ''' <summary>
    ''' The two percentage elements use offsets 400 and 500 in ControlID.
    ''' </summary>
    Const cstrTypeNameMwst As String = _
          cstrProzenteNamespace & "#Mwst"

    Const cstrTypeNameSkonto As String = _
          cstrProzenteNamespace & "#Skonto"

    ''' <summary>
    ''' Must equal the highest Case in SmartDocXmlTypeName. The Int16 value widens to Integer when
    ''' SmartDocXmlTypeCount returns it.
    ''' </summary>
    Const cintNumberOfTypeNames As Int16 = 6
    ''' <summary>
    ''' Holds the solution folder with a trailing backslash from SmartDocInitialize. Until that call
    ''' it is Nothing, and the concatenated paths become bare file names.
    ''' </summary>
    Private strSolutionDir As String

    ''' <summary>
    ''' Called when repaint of ActionPanes is completed
    ''' </summary>
    Private Sub OnPaneUpdateComplete(ByVal Target As Object) _
       Implements ISmartDocument.OnPaneUpdateComplete
    End Sub

    Private Sub PopulateOther(ByVal ControlID As Integer, _
                              ByVal ApplicationName As String, _
                              ByVal LocaleID As Integer, _
                              ByVal Text As String, _
                              ByVal Xml As String, _
                              ByVal Target As Object, _
                              ByVal Props As ISmartDocProperties) _
       Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateOther
    End Sub

    ''' <summary>
    ''' Called when a new instance of the smart document 
    ''' is initialized.
    ''' </summary>
    Private Sub SmartDocInitialize(ByVal ApplicationName As String, _
                                   ByVal Document As Object, _
                                   ByVal SolutionPath As String, _
                                   ByVal SolutionRegKeyRoot As String) _
       Implements ISmartDocument.SmartDocInitialize
        ' Office passes the folder without a trailing separator; one is added so that Hilfe.htm,
        ' bestellung.xml and reset.xml can be appended to it directly.
        strSolutionDir = SolutionPath + "\"
    End Sub

    ''' <summary>
    ''' Property that returns the number of XML type names
    ''' that the smart document recognizes.
    ''' </summary>
    Private ReadOnly Property SmartDocXmlTypeCount() _
                    As Integer Implements ISmartDocument.SmartDocXmlTypeCount
        Get
            ' Must equal the number of cases in SmartDocXmlTypeName. Type IDs are requested from 1
            ' up to this count, and an ID without a case returns Nothing.
            Return cintNumberOfTypeNames
        End Get
    End Property

    ''' <summary>
    ''' Property that returns the XML type name
    ''' corresponding to the specified index.
    ''' </summary>
    Private ReadOnly Property SmartDocXmlTypeName(ByVal XMLTypeID As Integer) _
                     As String Implements ISmartDocument.SmartDocXmlTypeName
        Get
            Select Case XMLTypeID
                Case 1
                    Return cstrDefaultTypeName
                Case 2
                    Return cstrTypeNameArtNr
                Case 3
                    Return cstrTypeNameAnzahl
                Case 4
                    Return cstrTypeNameEinzelpreis
                Case 5
                    Return cstrTypeNameMwst
                Case 6
                    Return cstrTypeNameSkonto
            End Select
        End Get
    End Property


    ''' <summary>
    ''' LocaleID is ignored, so captions are German in every locale. IDs 2 to 4 share one caption,
    ''' so all three input elements show the same pane heading.
    ''' </summary>
    Private ReadOnly Property SmartDocXmlTypeCaption(ByVal XMLTypeID As Integer, _
          ByVal LocaleID As Integer) As String Implements _
                                              ISmartDocument.SmartDocXmlTypeCaption

        Get
            ' An unlisted ID returns Nothing, like the type-name lookup.
            Select Case XMLTypeID
                Case 1
                    Return "Abrechnung"
                Case 2, 3, 4
                    Return "Bestelldetails"
                Case 5
                    Return "Mehrwertsteuersatz"
                Case 6
                    Return "Skonto"
            End Select
        End Get
    End Property

    ''' <summary>
    '''  Property that returns the number of controls
    '''  for the specified XML type name.
    ''' </summary>
    Private ReadOnly Property ControlCount(ByVal XMLTypeName As String) As Integer _
                                            Implements ISmartDocument.ControlCount
        Get
            ' The three input types each get three controls: a fetch link, a reset link and a help
            ' section. Mwst gets three rate links; Skonto and the default type each get one
            ' control. An unknown type name returns 0, so it gets no controls. Each count must
            ' match the IDs handled in ControlTypeFromID and ControlCaptionFromID.
            Select Case XMLTypeName
                Case cstrDefaultTypeName
                    Return 1 
                Case cstrTypeNameArtNr, cstrTypeNameAnzahl
                    Return 3
                Case cstrTypeNameEinzelpreis
                    Return 3
                Case cstrTypeNameMwst
                    Return 3
                Case cstrTypeNameSkonto
                    Return 1
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Indexer that returns the control ID based on the 
    ''' specified XML type associated with the control and 
    ''' the index of the control.
    ''' </summary>
    Private ReadOnly Property ControlID(ByVal XMLTypeName As String, _
                                 ByVal ControlIndex As Integer) As Integer _
                                               Implements ISmartDocument.ControlID
        Get
            ' Office passes ControlIndex from 1 to ControlCount for the type. For example, Anzahl
            ' with index 2 gives 202, which ControlTypeFromID marks as a link captioned "Reset".
            ' An unknown type returns 0.
            Select Case XMLTypeName

                Case cstrDefaultTypeName
                    Return ControlIndex
                Case cstrTypeNameArtNr
                    Return ControlIndex + 100
                Case cstrTypeNameAnzahl
                    Return ControlIndex + 200
                Case cstrTypeNameEinzelpreis
                    Return ControlIndex + 300
                Case cstrTypeNameMwst
                    Return ControlIndex + 400
                Case cstrTypeNameSkonto
                    Return ControlIndex + 500
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the C_TYPE enum based on the 
    ''' control ID of a control
    ''' </summary>
    Public ReadOnly Property ControlTypeFromID(ByVal ControlID As Integer, _
                                       ByVal ApplicationName As String, _
                                       ByVal LocaleID As Integer) As C_TYPE _
                                      Implements ISmartDocument.ControlTypeFromID
        Get
            ' Must list every ID ControlID can produce: 1, 101-103, 201-203, 301-303, 401-403 and
            ' 501. An ID missing here falls through with the enum's default value, and its control
            ' would not get the intended type.
            Select Case ControlID
                Case 1
                    Return C_TYPE.C_TYPE_HELPURL
                ' The first two controls of each input type are links, and InvokeControl handles
                ' them.
                Case 101, 201, 301, 102, 202, 302
                    Return C_TYPE.C_TYPE_LINK
                Case 103, 203, 303
                    Return C_TYPE.C_TYPE_HELP
                ' The three Mwst controls are links too; clicking one writes a fixed rate into the
                ' target cell.
                Case 401, 402, 403
                    Return C_TYPE.C_TYPE_LINK
                Case 501
                    Return C_TYPE.C_TYPE_RADIOGROUP
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the name of a control based on its control ID
    ''' </summary>
    Private ReadOnly Property ControlNameFromID(ByVal ControlID As Integer) _
               As String Implements ISmartDocument.ControlNameFromID
        Get
            ' Appends the ID's decimal text, so 302 becomes "K14_04302". Distinct IDs always give
            ' distinct names.
            Return "K14_04" & CStr(ControlID)
        End Get
    End Property

    ''' <summary>
    ''' Returns a description for a control based on its control id
    ''' </summary>
    Private ReadOnly Property ControlCaptionFromID(ByVal ControlID As Integer, _
                   ByVal ApplicationName As String, _
                   ByVal LocaleID As Integer, _
                   ByVal bstrText As String, _
                   ByVal bstrXML As String, _
                   ByVal Target As Object) As String _
                                  Implements ISmartDocument.ControlCaptionFromID
        Get
            ' Captions follow the same ID layout as ControlTypeFromID, so a new ID needs a case in
            ' both.
            Select Case ControlID
                Case 1
                    Return "Hilfetext"

                Case 101, 201, 301
                    Return "Bestelldetails holen"

                Case 102, 202, 302
                    Return "Reset"

                Case 103, 203, 303
                    Return "Hilfe"

                Case 401
                    Return "normaler Mehrwertsteuersatz"
                Case 402
                    Return "ermäßigter Mehrwertsteuersatz"
                Case 403
                    Return "Mehrwertsteuer entfällt"
                Case 501
                    Return "Skonti auswählen"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Populates content for the help pane for a given control.
    ''' </summary>
    Private Sub PopulateHelpContent(ByVal ControlID As Integer, _
                                    ByVal ApplicationName As String, _
                                    ByVal LocaleID As Integer, _
                                    ByVal Text As String, _
                                    ByVal Xml As String, _
                                    ByVal Target As Object, _
                                    ByVal Props As ISmartDocProperties, _
                                    ByRef Content As String) _
       Implements ISmartDocument.PopulateHelpContent
        ' Control 1 is a help-URL control, so Content is a file path in the solution folder;
        ' ExpandHelp True opens it already expanded. The help controls of the input types get
        ' inline HTML instead and start collapsed. Any other ID leaves Content unchanged.
        Select Case ControlID
            Case 1
                Content = strSolutionDir & "Hilfe.htm"
                
                Props.Write("ExpandHelp", "True")
            Case 103, 203, 303
                Content = "<html><body>" & _
                     "Daten durch obige Links holen oder entfernen." & _
                    "</body></html>"
                
                Props.Write("ExpandHelp", "False")
             End Select
    End Sub

    ''' <summary>
    ''' Provides the image source path for the control in the Smart Tag pane.
    ''' </summary>
    Private Sub PopulateImage(ByVal ControlID As Integer, _
                              ByVal ApplicationName As String, _
                              ByVal LocaleID As Integer, _
                              ByVal Text As String, _
                              ByVal Xml As String, _
                              ByVal Target As Object, _
                              ByVal Props As ISmartDocProperties, _
                              ByRef imageSrc As String) _
       Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateImage
        ' ControlTypeFromID returns no image, checkbox, list, combo, textbox, ActiveX or
        ' document-fragment type. The empty Select blocks here and in the next handlers therefore
        ' have no IDs to serve.
        Select Case ControlID
        End Select

    End Sub

    ''' <summary>
    ''' Handles the ImageClick event for a given control.
    ''' </summary>
    Private Sub ImageClick(ByVal ControlID As Integer, _
                           ByVal ApplicationName As String, _
                           ByVal Target As Object, _
                           ByVal Text As String, _
                           ByVal Xml As String, _
                           ByVal LocaleID As Integer, _
                           ByVal XCoordinate As Integer, _
                           ByVal YCoordinate As Integer) _
        Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.ImageClick
        Select Case ControlID
        End Select
        
    End Sub

    ''' <summary>
    ''' Provides the checked state of the checkbox control
    ''' in the Smart Tag pane.
    ''' </summary>
    Private Sub PopulateCheckbox(ByVal ControlID As Integer, _
                                     ByVal ApplicationName As String, _
                                     ByVal LocaleID As Integer, _
                                     ByVal Text As String, _
                                     ByVal Xml As String, _
                                     ByVal Target As Object, _
                                     ByVal Props As ISmartDocProperties, _
                                     ByRef [Checked] As Boolean) _
               Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateCheckbox
        Select Case ControlID
        End Select
    End Sub

    ''' <summary>
    ''' Handles the OnCheckboxChange event for a given control.
    ''' </summary>
    Private Sub OnCheckboxChange(ByVal ControlID As Integer, _
                                 ByVal Target As Object, _
                                 ByVal [Checked] As Boolean) _
               Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.OnCheckboxChange
        Select Case ControlID
        End Select
    End Sub

    ''' <summary>
    ''' Provides contents of the listbox or combobox controls
    ''' in the Smart Tag pane.
    ''' </summary>
    Private Sub PopulateListOrComboContent( _
                         ByVal ControlID As Integer, _
                         ByVal ApplicationName As String, _
                         ByVal LocaleID As Integer, _
                         ByVal Text As String, _
                         ByVal Xml As String, _
                         ByVal Target As Object, _
                         ByVal Props As ISmartDocProperties, _
                         ByRef list As Array, _
                         ByRef Count As Integer, _
                         ByRef InitialSelected As Integer) _
             Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateListOrComboContent
        Select Case ControlID
        End Select
    End Sub

    ''' <summary>
    ''' Handles the OnListOrComboSelectChange event for a given control.
    ''' </summary>
    Private Sub OnListOrComboSelectChange(ByVal ControlID As Integer, _
                      ByVal Target As Object, _
                      ByVal Selected As Integer, _
                      ByVal Value As String) _
             Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.OnListOrComboSelectChange
        Select Case ControlID
        End Select
    End Sub

    ''' <summary>
    ''' Populates the list of radio buttons in the Smart Tag pane.
    ''' </summary>
    Private Sub PopulateRadioGroup( _
                  ByVal ControlID As Integer, _
                  ByVal ApplicationName As String, _
                  ByVal LocaleID As Integer, _
                  ByVal Text As String, _
                  ByVal Xml As String, _
                  ByVal Target As Object, _
                  ByVal Props As ISmartDocProperties, _
                  ByRef list As Array, _
                  ByRef Count As Integer, _
                  ByRef InitialSelected As Integer) _
             Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateRadioGroup
        ' Control 501 is the only radio group. Count tells Office how many entries to read from
        ' list, which is filled from index 1. InitialSelected is not set, so it keeps the value
        ' Office passed in.
        Select Case ControlID
            Case 501
                ' Count must match the number of list assignments below; a larger Count would
                ' expose unset entries.
                Count = 4
                list(1) = "3%"
                list(2) = "2%"
                list(3) = "1%"
                list(4) = "0%"
        End Select
    End Sub

    ''' <summary>
    ''' Handles the RadioGroupSelectChange event for a given control.
    ''' </summary>
    Private Sub OnRadioGroupSelectChange(ByVal ControlID As Integer, _
                                         ByVal Target As Object, _
                                         ByVal Selected As Integer, _
                                         ByVal Value As String) _
         Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.OnRadioGroupSelectChange
        Select Case ControlID
            Case 501
                ' Value is the chosen entry's text, such as "2%", and it is written to the cell as
                ' given. Target is an Object, so .value is bound late at run time.
                Target.value = Value
        End Select
    End Sub

    Private Sub OnRadioSelectChange(ByVal ControlID As Integer, _
                                  ByVal Target As Object, _
                                  ByVal Selected As Integer, _
                                  ByVal Value As String)
        Select Case ControlID
        End Select
    End Sub

    ''' <summary>
    ''' Provides the contents of the textbox controls in the Smart Tag pane.
    ''' </summary>
    Private Sub PopulateTextboxContent(ByVal ControlID As Integer, _
                                       ByVal ApplicationName As String, _
                                       ByVal LocaleID As Integer, _
                                       ByVal Text As String, _
                                       ByVal Xml As String, _
                                       ByVal Target As Object, _
                                       ByVal Props As ISmartDocProperties, _
                                       ByRef Value As String) _
              Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateTextboxContent
        Select Case ControlID
           
        End Select
    End Sub

    ''' <summary>
    ''' Handles the OnTextboxContentChange event for a given control.
    ''' </summary>
    Private Sub OnTextboxContentChange(ByVal ControlID As Integer, _
                                       ByVal Target As Object, _
                                       ByVal Value As String) _
              Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.OnTextboxContentChange
        Select Case ControlID
            
        End Select
    End Sub

    ''' <summary>
    ''' Populates the ActiveX control properties in the Smart Tag pane.
    ''' </summary>
    Private Sub PopulateActiveXProps( _
                 ByVal ControlID As Integer, _
                 ByVal ApplicationName As String, _
                 ByVal LocaleID As Integer, _
                 ByVal Text As String, _
                 ByVal Xml As String, _
                 ByVal Target As Object, _
                 ByVal Props As ISmartDocProperties, _
                 ByVal ActiveXPropBag As ISmartDocProperties) _
          Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateActiveXProps
        Select Case ControlID
          
        End Select
    End Sub

    ''' <summary>
    ''' Populates the content of the document fragment
    ''' for a given control.
    ''' </summary>
    Private Sub PopulateDocumentFragment(ByVal ControlID As Integer, _
                         ByVal ApplicationName As String, _
                         ByVal LocaleID As Integer, _
                         ByVal Text As String, _
                         ByVal Xml As String, _
                         ByVal Target As Object, _
                         ByVal Props As ISmartDocProperties, _
                         ByRef DocumentFragment As String) _
              Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.PopulateDocumentFragment
        Select Case ControlID
           
        End Select
    End Sub

    ''' <summary>
    ''' Executes during Onclick event of a link.
    ''' </summary>
    Private Sub InvokeControl(ByVal ControlID As Integer, _
                                  ByVal ApplicationName As String, _
                                  ByVal Target As Object, _
                                  ByVal Text As String, _
                                  ByVal Xml As String, _
                                  ByVal LocaleID As Integer) _
             Implements Microsoft.Office.Interop.SmartTag.ISmartDocument.InvokeControl
        ' The same ID layout as ControlTypeFromID selects the action; the fetch and reset links
        ' behave the same whichever input element is selected.
        Select Case ControlID
            Case 101, 201, 301
                ' Target.parent.parent goes from the target to its sheet, then to the workbook
                ' that owns the XML map "Bestellungen_Zuordnung". The second Import argument,
                ' True, overwrites the mapped data instead of appending to it.
                Target.parent.parent. _
                       XmlMaps("Bestellungen_Zuordnung"). _
                       Import(strSolutionDir & "bestellung.xml", True)
            Case 102, 202, 302
                ' Importing reset.xml through the same map overwrites the data fetched from
                ' bestellung.xml.
                Target.parent.parent. _
                       XmlMaps("Bestellungen_Zuordnung"). _
                       Import(strSolutionDir & "reset.xml", True)
            Case 401
                ' Rates are stored as fractions, so a percent-formatted cell shows 0.16 as 16% and
                ' 0.07 as 7%.
                Target.value = 0.16
            Case 402
                Target.value = 0.07
            Case 403
                ' Writes zero rather than clearing the cell, so formulas that read the rate still
                ' get a number.
                Target.value = 0
        End Select
    End Sub
End Class
