' Supplies smart tag actions for two tag types, one for solid bodies with volume verbs and one for
' areas with surface verbs, through the Office smart tag action interfaces.
' ISmartTagAction2_SmartTagInitialize sets the verb counts that VerbCount reports, and both counts
' stay zero until it runs. VerbID turns each tag's verb index into a global ID: 1–2 for bodies and
' 101–104 for areas. The name, caption and invoke members all switch on that ID. InvokeVerb2
' inserts rows below the target cell and fills them with a labelled input block and a result
' formula.
Imports Microsoft.Office.Interop

Public Class SmartTagAction
    Implements SmartTag.ISmartTagAction
    Implements SmartTag.ISmartTagAction2

    ''' <summary>
    ''' Number of verbs the body tag offers. SmartTagInitialize sets it to 2, matching the IDs 1 and
    ''' 2 handled elsewhere.
    ''' </summary>
    Private gintActions1 As Integer
    ''' <summary>
    ''' Number of verbs the area tag offers. SmartTagInitialize sets it to 4, matching the IDs 101
    ''' to 104.
    ''' </summary>
    Private gintActions2 As Integer

    Private ReadOnly Property ISmartTagAction_Name(ByVal LocaleID As Integer) As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.Name
        Get
            Return "Geometrie"
        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_Desc(ByVal LocaleID As Integer) As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.Desc
        Get
            Return "xlRezepte Actions"
        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_ProgId() As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.ProgId
        Get
            Return "K14_03.SmartTagAction"
        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_SmartTagCaption(ByVal SmartTagID As Integer, ByVal LocaleID As Integer) As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.SmartTagCaption
        Get

            ' The tag index is 1-based. Any index other than 1 or 2 falls through, and the getter
            ' returns Nothing.
            Select Case SmartTagID
                Case 1
                    Return "Volumen"
                Case 2
                    Return "Flächen"
            End Select

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_SmartTagCount() As Integer Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.SmartTagCount
        Get
            Return 2
        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_SmartTagName(ByVal SmartTagID As Integer) As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.SmartTagName
        Get

            ' These names must match the Case strings in VerbCount and VerbID exactly, or those
            ' members treat the tag as unknown.
            Select Case SmartTagID
                Case 1
                    Return "xlRezepteNET#Körper"
                Case 2
                    Return "xlRezepteNET#Flächen"
            End Select

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_VerbCaptionFromID(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.VerbCaptionFromID

        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_VerbCount(ByVal SmartTagName As String) As Integer Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.VerbCount
        Get

            Select Case SmartTagName

                Case "xlRezepteNET#Körper"

                    Return gintActions1

                Case "xlRezepteNET#Flächen"

                    Return gintActions2

                Case Else
                    ' Nothing converts to 0 for an Integer, so an unknown tag reports no verbs.
                    Return Nothing
            End Select

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_VerbID(ByVal SmartTagName As String, ByVal VerbIndex As Integer) As Integer Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.VerbID
        Get

            Select Case SmartTagName

                Case "xlRezepteNET#Körper"

                    Return VerbIndex

                Case "xlRezepteNET#Flächen"

                    ' Adding 100 keeps the area IDs apart from the body IDs 1–2. For example, area
                    ' verb index 3 gives 103, which maps to "FRechteck" and the caption
                    ' "Rechteck".
                    Return VerbIndex + 100

                Case Else
                    ' Nothing becomes 0 here, and ID 0 matches no Case in the name, caption or
                    ' invoke members.
                    Return Nothing
            End Select

        End Get

    End Property

    Private ReadOnly Property ISmartTagAction_VerbNameFromID(ByVal VerbID As Integer) As String Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.VerbNameFromID
        Get

            ' Each global ID from VerbID gets an internal name. A missing ID returns Nothing.
            Select Case VerbID

                Case 1
                    Return "VKugel"

                Case 2
                    Return "VQuader"

                Case 101
                    Return "FKreis"
                Case 102
                    Return "FKugel"
                Case 103
                    Return "FRechteck"
                Case 104
                    Return "FQuader"
            End Select


        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_IsCaptionDynamic(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As Boolean
        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction_ShowSmartTagIndicator(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As Boolean
        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction2_IsCaptionDynamic(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As Boolean Implements SmartTag.ISmartTagAction2.IsCaptionDynamic
        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction2_ShowSmartTagIndicator(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer) As Boolean Implements SmartTag.ISmartTagAction2.ShowSmartTagIndicator
        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagAction2_VerbCaptionFromID2(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal LocaleID As Integer, ByVal Properties As SmartTag.ISmartTagProperties, ByVal Text As String, ByVal Xml As String, ByVal Target As Object) As String Implements SmartTag.ISmartTagAction2.VerbCaptionFromID2
        Get

            ' IDs 1 and 102 both show "Kugel", and IDs 2 and 104 both show "Quader". The menu
            ' entry is told apart only by the tag it belongs to: volume versus surface.
            Select Case VerbID

                Case 1
                    Return "Kugel"

                Case 2
                    Return "Quader"

                Case 101
                    Return "Kreis"
                Case 102
                    Return "Kugel"
                Case 103
                    Return "Rechteck"
                Case 104
                    Return "Quader"
            End Select

        End Get
    End Property

    Private Sub ISmartTagAction_InvokeVerb(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal Target As Object, ByVal Properties As Microsoft.Office.Interop.SmartTag.ISmartTagProperties, ByVal Text As String, ByVal Xml As String) Implements Microsoft.Office.Interop.SmartTag.ISmartTagAction.InvokeVerb

    End Sub

    Private Sub ISmartTagAction_SmartTagInitialize(ByVal ApplicationName As String)

    End Sub

    ''' <summary>
    ''' Target is typed as Object, so offset, entirerow, value and formula are resolved late at run
    ''' time. The code uses Target as an Excel Range. Labels go one column to the right of it, and
    ''' values go two columns to the right.
    ''' </summary>
    Private Sub ISmartTagAction2_InvokeVerb2(ByVal VerbID As Integer, ByVal ApplicationName As String, ByVal Target As Object, ByVal Properties As SmartTag.ISmartTagProperties, ByVal Text As String, ByVal Xml As String, ByVal LocaleID As Integer) Implements SmartTag.ISmartTagAction2.InvokeVerb2

        ' Each insert lands directly below Target and pushes earlier inserted rows down, leaving
        ' five blank rows. Five is the most any block uses: the cuboid blocks write row offsets 1
        ' to 5.
        For idx As Integer = 1 To 5
            Target.offset(1, 0).entirerow.insert()
        Next

        Select Case VerbID

            Case 1

                Target.offset(1, 1).value = "Kugel"
                Target.offset(1, 1).font.bold = True

                Target.offset(2, 1).value = "Radius"
                ' Input cells get fill colour 13434828. Result cells are left unfilled.
                Target.offset(2, 2).interior.color = 13434828

                Target.offset(3, 1).value = "Volumen"
                ' Z(-1)S refers to the cell one row up in the same column, here the radius. For a
                ' radius of 2 this gives 4/3·π·8 ≈ 33.51.
                Target.offset(3, 2).formula = "=4/3*PI()*Z(-1)S^3"

            Case 2

                Target.offset(1, 1).value = "Quader"
                Target.offset(1, 1).font.bold = True

                Target.offset(2, 1).value = "Länge"
                Target.offset(3, 1).value = "Breite"
                Target.offset(4, 1).value = "Höhe"

                ' The three filled cells at row offsets 2 to 4 are the inputs that the volume
                ' formula below refers to.
                Target.offset(2, 2).interior.color = 13434828
                Target.offset(3, 2).interior.color = 13434828
                Target.offset(4, 2).interior.color = 13434828

                Target.offset(5, 1).value = "Volumen"

                ' Z(-3)S, Z(-2)S and Z(-1)S are length, width and height, counted upward from the
                ' result row. For 2, 3 and 4 the result is 24.
                Target.offset(5, 2).formula = "=Z(-3)S*Z(-2)S*Z(-1)S"


            Case 101

                Target.offset(1, 1).value = "Kreis"
                Target.offset(1, 1).font.bold = True

                Target.offset(2, 1).value = "Radius"
                Target.offset(2, 2).interior.color = 13434828

                Target.offset(3, 1).value = "Fläche"
                ' Same layout as the sphere volume block. A radius of 1 yields π ≈ 3.14.
                Target.offset(3, 2).formula = "=PI()*Z(-1)S^2"


            Case 102

                Target.offset(1, 1).value = "Kugel"
                Target.offset(1, 1).font.bold = True

                Target.offset(2, 1).value = "Radius"
                Target.offset(2, 2).interior.color = 13434828

                Target.offset(3, 1).value = "Fläche"
                ' Sphere surface area. A radius of 1 yields 4π ≈ 12.57.
                Target.offset(3, 2).formula = "=4*PI()*Z(-1)S^2"

            Case 103

                Target.offset(1, 1).value = "Rechteck"
                Target.offset(1, 1).font.bold = True

                Target.offset(2, 1).value = "Länge"
                Target.offset(3, 1).value = "Breite"

                Target.offset(2, 2).interior.color = 13434828
                Target.offset(3, 2).interior.color = 13434828

                Target.offset(4, 1).value = "Fläche"
                ' Length times width, from the two cells above. For 3 and 4 the result is 12.
                Target.offset(4, 2).formula = "=Z(-2)S*Z(-1)S"

            Case 104

                Target.offset(1, 1).value = "Quader"
                Target.offset(1, 1).font.bold = True

                Target.offset(2, 1).value = "Länge"
                Target.offset(3, 1).value = "Breite"
                Target.offset(4, 1).value = "Höhe"

                Target.offset(2, 2).interior.color = 13434828
                Target.offset(3, 2).interior.color = 13434828
                Target.offset(4, 2).interior.color = 13434828

                Target.offset(5, 1).value = "Fläche"
                ' Sum of the three face pairs. For 2, 3 and 4 the result is 2·(6+8+12) = 52.
                Target.offset(5, 2).formula = "=2*(Z(-3)S*Z(-2)S+Z(-3)S*Z(-1)S+Z(-2)S*Z(-1)S)"


        End Select




    End Sub

    ''' <summary>
    ''' VerbCount depends on this running first, since the counts are zero until then. The values
    ''' must match the number of IDs VerbID can produce for each tag: 2 for bodies and 4 for areas.
    ''' </summary>
    Private Sub ISmartTagAction2_SmartTagInitialize(ByVal ApplicationName As String) Implements SmartTag.ISmartTagAction2.SmartTagInitialize

        gintActions1 = 2
        gintActions2 = 4

    End Sub

End Class
