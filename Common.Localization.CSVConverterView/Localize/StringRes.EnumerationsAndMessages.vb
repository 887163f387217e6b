' Writes localized user-interface texts into a ResXResourceWriter that the caller supplies. Each
' method covers one group of texts: enumeration labels, a save-file dialog, messages for writing a
' CSV file, button captions, error and validation messages, and open-file dialog texts. Each
' method runs a Select Case on a language code and then calls AddResource for a fixed list of
' key/text pairs. Inside one method every language branch writes the same keys, so a lookup by key
' works whichever language was generated. No two methods write the same key and none of them keep
' state, so the call order does not change what any key receives.
Namespace Localize
    Partial Public Class StringRes
        ''' <summary>
        ''' Adds the display labels for the enumerations, each under its own key. Only "de", "gb"
        ''' and "cz" write anything. Any other code, including Nothing or an empty string, matches
        ''' no branch, so the writer is left without these keys. The writer is passed ByVal, but it
        ''' is a reference type, so the entries land in the caller's writer object. Errors from
        ''' AddResource are not caught here and go up to the caller.
        ''' </summary>
        Public Sub Localize_Enumerations(ByVal w As System.Resources.ResXResourceWriter, ByVal sLang As String)
            ' The code is matched as a whole string. A regional form such as "de-DE" matches no
            ' branch, so the caller must pass the bare two-letter code this method expects.
            Select Case sLang
                Case "de"
                    With w
                        ' The ENUM_MERKMALART_* keys use the underscore form. Keys further down
                        ' use a dot between the group and the member, as in
                        ' ENUM_BEREICH.PRESSWERK. A consumer must use the exact form, because the
                        ' two styles are different names.
                        .AddResource("ENUM_MERKMALART_TMAX", "T MAX")
                        .AddResource("ENUM_MERKMALART_LAGE", "LAGE")
                        .AddResource("ENUM_MERKMALART_SYMMETRIE", "SYMMETRIE")
                        .AddResource("ENUM_MERKMALART_DISTANZ", "DISTANZ")
                        .AddResource("ENUM_MERKMALART_UNKNOWN", "UNBEKANNT")
                        .AddResource("ENUM_MERKMALART_DISTANZMAX", "DISTANZ MAX")
                        .AddResource("ENUM_MERKMALART_DISTANZMIN", "DISTANZ MIN")
                        .AddResource("ENUM_MERKMALART_PUNKT_EBENE", "DISTANZ PUNKT EBENE")
                        .AddResource("ENUM_MERKMALART_PUNKT_GERADE", "DISTANZ PUNKT GERADE")

                        ' The axis labels are the same in every language branch. They are still
                        ' written once per branch, because each language is generated into its own
                        ' writer and needs the complete key set.
                        .AddResource("ENUM_MERKMALACHSE_D3", "3D")
                        .AddResource("ENUM_MERKMALACHSE_D2XY", "2D-XY")
                        .AddResource("ENUM_MERKMALACHSE_D2YZ", "2D-YZ")
                        .AddResource("ENUM_MERKMALACHSE_D2ZX", "2D-ZX")


                        ' The ENUM_FILTER_* texts are labels only. The keys must stay identical
                        ' across the three branches so that a filter list resolves in every
                        ' language.
                        .AddResource("ENUM_FILTER_AUS", "AUS")
                        .AddResource("ENUM_FILTER_SET", "SET")
                        .AddResource("ENUM_FILTER_DATEI", "DATEI")
                        .AddResource("ENUM_FILTER_SEKTION", "SEKTION")
                        .AddResource("ENUM_FILTER_FEATURE_TYPE", "ELEMENT_TYP")
                        .AddResource("ENUM_FILTER_MEASURING_TASK", "MESSAUFGABE")
                        .AddResource("ENUM_FILTER_DIRECTION_OF_CHECK", "AUSGABE")
                        .AddResource("ENUM_FILTER_TEILENUMMER", "TEILENUMMER")
                        .AddResource("ENUM_FILTER_MESSPROGRAMM", "MESSPROGRAMM")
                        .AddResource("ENUM_FILTER_BYCOLOR", "FARBE")
                        .AddResource("ENUM_FILTER_PCDFEATURETYPE", "PCD ELEMENTTYP")
                        .AddResource("ENUM_FILTER_AUSRICHTUNG", "AUSRICHTUNG")
                        .AddResource("ENUM_FILTER_BEREICH", "BEREICH")
                        .AddResource("ENUM_FILTER_VIER", "4")
                        .AddResource("ENUM_FILTER_ANTASTRICHTUNG", "ANTASTRICHTUNG")
                        .AddResource("ENUM_FILTER_ESFFEATURETYPE", "ESF ELEMENTTYP")

                        ' Every branch writes this key and the next one, even where the text is
                        ' left as in another language, so a lookup never misses in a generated
                        ' language.
                        .AddResource("ENUM_BIT_ON_LAYER_FILTER_SELECTED_BITS", "AUSWAHL")
                        .AddResource("ENUM_GROUPINGOPTION_SECTIONCUTPLANE", "SCHNITTEBENE")

                        'BEREICH
                        .AddResource("ENUM_BEREICH.PRESSWERK", "Presswerk")
                        .AddResource("ENUM_BEREICH.PRODUKTION", "Produktion")

                        'J/N
                        .AddResource("ENUM_JANEIN.JA", "Ja")
                        .AddResource("ENUM_JANEIN.NEIN", "Nein")

                        'Punkttyp 
                        .AddResource("ENUM_POINTTYP.SURFACE", "Flächenpunkt")
                        .AddResource("ENUM_POINTTYP.VECTOR", "Vektorpunkt")

                        'Farbeinstellungen merken in der CSV Datei
                        .AddResource("ENUM_UPDATECOLOR.NORMTEIL_MISSING", "NORMTEIL_FEHLT")

                        'Fixturing Case
                        .AddResource("ENUM_FIXTURING_CASE.ALWAYS", "IMMER")
                        .AddResource("ENUM_FIXTURING_CASE.YES_NO", "JA/NEIN")

                        'Insert at mode
                        .AddResource("ENUM_INSERTATMODE.CURSOR", "Cursor")
                        .AddResource("ENUM_INSERTATMODE.ID", "ID")
                        .AddResource("ENUM_INSERTATMODE.END_OF_PARTPROGRAM", "Programmende")

                        'ESFType
                        .AddResource("ENUM_ESFTYPE.UNKOWN", "Unbekannt")
                        .AddResource("ENUM_ESFTYPE.HOLE", "Lochung")
                        .AddResource("ENUM_ESFTYPE.POINT", "Punkt")
                        .AddResource("ENUM_ESFTYPE.CONTOURPOINT", "Konturpunkt")
                        .AddResource("ENUM_ESFTYPE.STANDARDPART", "Normteil")

                        'CSimVwFeatureWriteMode
                        .AddResource("ENUM_WRITE_FEATUREMODE.VW_NORM_FEATURE", "Nach VW Norm")
                        .AddResource("ENUM_WRITE_FEATUREMODE.PCDMIS_FEATURE", "Als Autoelement")
                        .AddResource("ENUM_WRITE_FEATUREMODE.ESF_FEATURE", "Als ESF")

                        'STandardpart
                        .AddResource("ENUM_STANDARDPART.SHPERE", "KUGEL")
                        .AddResource("ENUM_STANDARDPART.CONE", "KEGEL")
                        .AddResource("ENUM_STANDARDPART.CYLINDER", "ZYLINDER")
                        .AddResource("ENUM_STANDARDPART.THREADEDHOLE", "GEWINDE")
                        .AddResource("ENUM_STANDARDPART.THREADEDPIN", "GEWINDESTIFT")
                        .AddResource("ENUM_STANDARDPART.TBOLT", "T-BOLZEN")
                        .AddResource("ENUM_STANDARDPART.HUTMUTTER", "HUTMUTTER")
                        .AddResource("ENUM_STANDARDPART.UNKOWN", "UNBEKANNT")
                        .AddResource("ENUM_STANDARDPART.MST_PARAMETER", "MST_PARAMETER")

                        ' The group here takes the dotted form, like
                        ' ENUM_INSPECTIONFEATURES_FILTER.CHANGES. The ".CHANGES" member is the
                        ' only one of that group written.
                        .AddResource("ENUM_INSPECTIONFEATURES_FILTER.CHANGES", "ÄNDERUNGEN")
                        ' The " 1" at the end of the label is part of the stored text in every
                        ' branch. Anything that compares or parses this label sees it too.
                        .AddResource("ENUM_INSPECTIONFEATURES_SORTBY.INDEX_IN_FILE", "INDEX IN DATEI 1")
                        .AddResource("ENUM_INSPECTIONFEATURES_SORTBY.FEATURE_ID", "ELEMENT NAME")

                        'NONE
                        .AddResource("ENUM_NONE", "-")

                        'Messmittlabweichung aktualisieren
                        .AddResource("ENUM_FX", "Fx")
                        .AddResource("ENUM_FY", "Fy")
                        .AddResource("ENUM_FZ", "Fz")
                        .AddResource("ENUM_KLEIN_FX", "fx")
                        .AddResource("ENUM_KLEIN_FY", "fy")
                        .AddResource("ENUM_KLEIN_FZ", "fz")

                    End With 'w

                ' The "gb" branch writes the same keys as "de" with English texts. Lines that keep
                ' the same text in both languages, such as "T MAX" and "SET", are still written
                ' here so the "gb" resources are complete.
                Case "gb"
                    With w
                        .AddResource("ENUM_MERKMALART_TMAX", "T MAX")
                        .AddResource("ENUM_MERKMALART_LAGE", "LOCATION")
                        .AddResource("ENUM_MERKMALART_SYMMETRIE", "SYMMETRY")
                        .AddResource("ENUM_MERKMALART_DISTANZ", "DISTANCE")
                        .AddResource("ENUM_MERKMALART_UNKNOWN", "UNKNOWN")
                        .AddResource("ENUM_MERKMALART_DISTANZMAX", "DISTANCE MAX")
                        .AddResource("ENUM_MERKMALART_DISTANZMIN", "DISTANCE MIN")
                        .AddResource("ENUM_MERKMALART_PUNKT_EBENE", "DISTANCE POINT PLANE")
                        .AddResource("ENUM_MERKMALART_PUNKT_GERADE", "DISTANCE POINT LINE")


                        .AddResource("ENUM_MERKMALACHSE_D3", "3D")
                        .AddResource("ENUM_MERKMALACHSE_D2XY", "2D-XY")
                        .AddResource("ENUM_MERKMALACHSE_D2YZ", "2D-YZ")
                        .AddResource("ENUM_MERKMALACHSE_D2ZX", "2D-ZX")

                        .AddResource("ENUM_FILTER_AUS", "OFF")
                        .AddResource("ENUM_FILTER_SET", "SET")
                        .AddResource("ENUM_FILTER_DATEI", "FILE")
                        .AddResource("ENUM_FILTER_SEKTION", "SECTION")
                        .AddResource("ENUM_FILTER_FEATURE_TYPE", "FEATURE_TYPE")
                        .AddResource("ENUM_FILTER_MEASURING_TASK", "MEASURING TASK")
                        .AddResource("ENUM_FILTER_DIRECTION_OF_CHECK", "OUTPUT")
                        .AddResource("ENUM_FILTER_TEILENUMMER", "PARTNUMBER")
                        .AddResource("ENUM_FILTER_MESSPROGRAMM", "MEASUREMENT ROUTINE")
                        .AddResource("ENUM_FILTER_BYCOLOR", "COLOR")
                        .AddResource("ENUM_FILTER_PCDFEATURETYPE", "PCD FEATURE TYPE")
                        .AddResource("ENUM_FILTER_AUSRICHTUNG", "ALIGNMENT")
                        .AddResource("ENUM_FILTER_BEREICH", "AREA")
                        .AddResource("ENUM_FILTER_VIER", "4")
                        .AddResource("ENUM_FILTER_ANTASTRICHTUNG", "TOUCH DIRECTION")
                        .AddResource("ENUM_FILTER_ESFFEATURETYPE", "ESF FEATURE TYPE")


                        .AddResource("ENUM_BIT_ON_LAYER_FILTER_SELECTED_BITS", "SELECTED")
                        .AddResource("ENUM_GROUPINGOPTION_SECTIONCUTPLANE", "SECTION CUT PLANE")

                        'BEREICH
                        .AddResource("ENUM_BEREICH.PRESSWERK", "Stamping")
                        .AddResource("ENUM_BEREICH.PRODUKTION", "Production")

                        'J/N
                        .AddResource("ENUM_JANEIN.JA", "Yes")
                        .AddResource("ENUM_JANEIN.NEIN", "No")

                        'Punkttyp 
                        .AddResource("ENUM_POINTTYP.SURFACE", "Surface point")
                        .AddResource("ENUM_POINTTYP.VECTOR", "Vector point")

                        'Farbeinstellungen merken in der CSV Datei
                        .AddResource("ENUM_UPDATECOLOR.NORMTEIL_MISSING", "STANDARDPART_MISSING")

                        'Fixturing Case
                        .AddResource("ENUM_FIXTURING_CASE.ALWAYS", "ALWAYS")
                        .AddResource("ENUM_FIXTURING_CASE.YES_NO", "YES/NO")

                        'Insert at mode
                        .AddResource("ENUM_INSERTATMODE.CURSOR", "Cursor")
                        .AddResource("ENUM_INSERTATMODE.ID", "ID")
                        .AddResource("ENUM_INSERTATMODE.END_OF_PARTPROGRAM", "End of program")

                        'ESFType
                        .AddResource("ENUM_ESFTYPE.UNKOWN", "Unkown")
                        .AddResource("ENUM_ESFTYPE.HOLE", "Hole")
                        .AddResource("ENUM_ESFTYPE.POINT", "Point")
                        .AddResource("ENUM_ESFTYPE.CONTOURPOINT", "Contourpoint")
                        .AddResource("ENUM_ESFTYPE.STANDARDPART", "Standardpart")

                        'CSimVwFeatureWriteMode
                        .AddResource("ENUM_WRITE_FEATUREMODE.VW_NORM_FEATURE", "Using VW Specs")
                        .AddResource("ENUM_WRITE_FEATUREMODE.PCDMIS_FEATURE", "As auto feature")
                        .AddResource("ENUM_WRITE_FEATUREMODE.ESF_FEATURE", "As ESF")

                        'STandardpart
                        .AddResource("ENUM_STANDARDPART.SHPERE", "SPHERE")
                        .AddResource("ENUM_STANDARDPART.CONE", "CONE")
                        .AddResource("ENUM_STANDARDPART.CYLINDER", "CYLINDER")
                        .AddResource("ENUM_STANDARDPART.THREADEDHOLE", "THREADED HOLE")
                        .AddResource("ENUM_STANDARDPART.THREADEDPIN", "THREADED PIN")
                        .AddResource("ENUM_STANDARDPART.TBOLT", "T-BOLT")
                        .AddResource("ENUM_STANDARDPART.HUTMUTTER", "COVERNUT")
                        .AddResource("ENUM_STANDARDPART.UNKOWN", "UNKNOWN")
                        .AddResource("ENUM_STANDARDPART.MST_PARAMETER", "MST_PARAMETER")

                        .AddResource("ENUM_INSPECTIONFEATURES_FILTER.CHANGES", "CHANGES")
                        .AddResource("ENUM_INSPECTIONFEATURES_SORTBY.INDEX_IN_FILE", "INDEX IN FILE 1")
                        .AddResource("ENUM_INSPECTIONFEATURES_SORTBY.FEATURE_ID", "FEATURE NAME")

                        'NONE
                        .AddResource("ENUM_NONE", "-")

                        'Messmittlabweichung aktualisieren
                        .AddResource("ENUM_FX", "Fx")
                        .AddResource("ENUM_FY", "Fy")
                        .AddResource("ENUM_FZ", "Fz")
                        .AddResource("ENUM_KLEIN_FX", "fx")
                        .AddResource("ENUM_KLEIN_FY", "fy")
                        .AddResource("ENUM_KLEIN_FZ", "fz")


                    End With 'w


                ' The "cz" branch writes the same key set again. It is the last recognized code;
                ' anything after it in the Select falls through with no entries added.
                Case "cz"

                    With w
                        .AddResource("ENUM_MERKMALART_TMAX", "T MAX")
                        .AddResource("ENUM_MERKMALART_LAGE", "POLOHA")
                        .AddResource("ENUM_MERKMALART_SYMMETRIE", "SYMETRIE")
                        .AddResource("ENUM_MERKMALART_DISTANZ", "VZDÁLENOST")
                        .AddResource("ENUM_MERKMALART_UNKNOWN", "NEZNÁMÉ")
                        .AddResource("ENUM_MERKMALART_DISTANZMAX", "VZDÁLENOST MAX")
                        .AddResource("ENUM_MERKMALART_DISTANZMIN", "VZDÁLENOST MIN")
                        .AddResource("ENUM_MERKMALART_PUNKT_EBENE", "VZDÁLENOST BOD ROVINA")
                        .AddResource("ENUM_MERKMALART_PUNKT_GERADE", "VZDÁLENOST BOD PŘÍMKA")

                        .AddResource("ENUM_MERKMALACHSE_D3", "3D")
                        .AddResource("ENUM_MERKMALACHSE_D2XY", "2D-XY")
                        .AddResource("ENUM_MERKMALACHSE_D2YZ", "2D-YZ")
                        .AddResource("ENUM_MERKMALACHSE_D2ZX", "2D-ZX")

                        .AddResource("ENUM_FILTER_AUS", "VYP")
                        .AddResource("ENUM_FILTER_SET", "SADA")
                        .AddResource("ENUM_FILTER_DATEI", "SOUBOR")
                        .AddResource("ENUM_FILTER_SEKTION", "ÚSEK")
                        .AddResource("ENUM_FILTER_FEATURE_TYPE", "TYP_PRVKU")
                        .AddResource("ENUM_FILTER_MEASURING_TASK", "MĚŘÍCÍ ÚLOHA")
                        .AddResource("ENUM_FILTER_DIRECTION_OF_CHECK", "VÝSTUP")
                        .AddResource("ENUM_FILTER_TEILENUMMER", "ČÍSLO DÍLU")
                        .AddResource("ENUM_FILTER_MESSPROGRAMM", "MĚŘÍCÍ PROGRAM")
                        .AddResource("ENUM_FILTER_BYCOLOR", "BARVA")
                        .AddResource("ENUM_FILTER_PCDFEATURETYPE", "PCD TYP PRVKU")
                        .AddResource("ENUM_FILTER_AUSRICHTUNG", "VYROVNÁNÍ")
                        .AddResource("ENUM_FILTER_BEREICH", "OBLAST")
                        .AddResource("ENUM_FILTER_VIER", "4")
                        .AddResource("ENUM_FILTER_ANTASTRICHTUNG", "SMĚR SNÍMÁNÍ")
                        .AddResource("ENUM_FILTER_ESFFEATURETYPE", "ESF TYP PRVKU")

                        .AddResource("ENUM_BIT_ON_LAYER_FILTER_SELECTED_BITS", "SELECTED")
                        .AddResource("ENUM_GROUPINGOPTION_SECTIONCUTPLANE", "ROVINA ŘEZÁNÍ")

                        .AddResource("ENUM_BEREICH.PRESSWERK", "Lisování")
                        .AddResource("ENUM_BEREICH.PRODUKTION", "Výroba")

                        'J/N
                        .AddResource("ENUM_JANEIN.JA", "Ano")
                        .AddResource("ENUM_JANEIN.NEIN", "Ne")

                        'Punkttyp 
                        .AddResource("ENUM_POINTTYP.SURFACE", "Povrchový bod")
                        .AddResource("ENUM_POINTTYP.VECTOR", "Vektorový bod")

                        'Farbeinstellungen merken in der CSV Datei
                        .AddResource("ENUM_UPDATECOLOR.NORMTEIL_MISSING", "STANDARDPART_MISSING")

                        'Fixturing Case
                        .AddResource("ENUM_FIXTURING_CASE.ALWAYS", "VŽDY")
                        .AddResource("ENUM_FIXTURING_CASE.YES_NO", "ANO/NE")

                        'Insert at mode
                        .AddResource("ENUM_INSERTATMODE.CURSOR", "Kurzor")
                        .AddResource("ENUM_INSERTATMODE.ID", "ID")
                        .AddResource("ENUM_INSERTATMODE.END_OF_PARTPROGRAM", "Konec programu")

                        'ESFType
                        .AddResource("ENUM_ESFTYPE.UNKOWN", "Neznámé")
                        .AddResource("ENUM_ESFTYPE.HOLE", "Otvor")
                        .AddResource("ENUM_ESFTYPE.POINT", "Bod")
                        .AddResource("ENUM_ESFTYPE.CONTOURPOINT", "Bod hrany")
                        .AddResource("ENUM_ESFTYPE.STANDARDPART", "Standardní díl")

                        'CSimVwFeatureWriteMode
                        .AddResource("ENUM_WRITE_FEATUREMODE.VW_NORM_FEATURE", "Using VW Specs")
                        .AddResource("ENUM_WRITE_FEATUREMODE.PCDMIS_FEATURE", "As auto feature")
                        .AddResource("ENUM_WRITE_FEATUREMODE.ESF_FEATURE", "As ESF")

                        'STandardpart
                        .AddResource("ENUM_STANDARDPART.SHPERE", "KOULE")
                        .AddResource("ENUM_STANDARDPART.CONE", "KUŽEL")
                        .AddResource("ENUM_STANDARDPART.CYLINDER", "VÁLEC")
                        .AddResource("ENUM_STANDARDPART.THREADEDHOLE", "ZÁVIT")
                        .AddResource("ENUM_STANDARDPART.THREADEDPIN", "ZÁVITOVÝ KOLÍK")
                        .AddResource("ENUM_STANDARDPART.TBOLT", "T ŠROUB")
                        .AddResource("ENUM_STANDARDPART.HUTMUTTER", "COVERNUT")
                        .AddResource("ENUM_STANDARDPART.UNKOWN", "NEZNÁMÉ")
                        .AddResource("ENUM_STANDARDPART.MST_PARAMETER", "MST_PARAMETER")

                        .AddResource("ENUM_INSPECTIONFEATURES_FILTER.CHANGES", "ZMĚNY")
                        .AddResource("ENUM_INSPECTIONFEATURES_SORTBY.INDEX_IN_FILE", "INDEX V SOUBOR 1")
                        .AddResource("ENUM_INSPECTIONFEATURES_SORTBY.FEATURE_ID", "ŽIVEL PŘÍJMENÍ")

                        'NONE
                        .AddResource("ENUM_NONE", "-")

                        'Messmittlabweichung aktualisieren
                        .AddResource("ENUM_FX", "Fx")
                        .AddResource("ENUM_FY", "Fy")
                        .AddResource("ENUM_FZ", "Fz")
                        .AddResource("ENUM_KLEIN_FX", "fx")
                        .AddResource("ENUM_KLEIN_FY", "fy")
                        .AddResource("ENUM_KLEIN_FZ", "fz")
                    End With 'w

            End Select

        End Sub

        ''' <summary>
        ''' Adds the title and filter description for a dialog that selects a FUM file. Only the
        ''' three known codes write entries; any other code leaves these keys out.
        ''' </summary>
        Public Sub Localize_SaveAsDialog_SelectFUMFile(ByVal w As System.Resources.ResXResourceWriter, ByVal sLang As String)
            Select Case sLang
                Case "de"
                    With w
                        .AddResource("SaveAsDialog_SelectFUMFile.Title", "FUM Datei auswählen")
                        ' The Filter value holds only a description with no '|'-separated pattern
                        ' part. It is the same plain form in every branch, unlike
                        ' IppDmsFileOpen.Filter further down.
                        .AddResource("SaveAsDialog_SelectFUMFile.Filter", "FUM Datei")

                    End With

                Case "gb"
                    With w
                        .AddResource("SaveAsDialog_SelectFUMFile.Title", "Select FUM file")
                        .AddResource("SaveAsDialog_SelectFUMFile.Filter", "FUM file")

                    End With
                Case "cz"
                    With w
                        .AddResource("SaveAsDialog_SelectFUMFile.Title", "Vybrat soubor FUM")
                        .AddResource("SaveAsDialog_SelectFUMFile.Filter", "Soubor FUM")

                    End With

            End Select
        End Sub

        ''' <summary>
        ''' Adds the caption and message texts used while CSV data is written from the part program:
        ''' the header-group notice, the three label errors and the structure error. This method has
        ''' a Case Else in place of branches for "gb" and "cz". So "de" gets German and every other
        ''' value, including "gb", "cz", an empty string or Nothing, gets the English set, and these
        ''' keys are always written. The writer is passed ByRef but never reassigned, so it behaves
        ''' the same as ByVal here.
        ''' </summary>
        Public Sub Localize_WriteSelectedToCSVFile(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    With w
                        ' Keys that start with "Messagebox_" hold message-box texts, and keys that
                        ' start with "Exception_" hold exception texts. The German and English
                        ' branches write the same keys, so either prefix resolves in every
                        ' language.
                        .AddResource("Messagebox_WriteCSVFile.Caption", "CSV-Datei Schreiben")
                        ' vbCrLf is a carriage return plus line feed. Two in a row give an empty
                        ' line. The message therefore shows as one line ending in "mit den ", then
                        ' a blank line, then two more lines, a blank line and the last sentence.
                        .AddResource("Messagebox_TELRILIN_CSVFILEHEADER_GROUP", "Die Gruppe 'TELRILIN_CSVFILEHEADER_GROUP' mit den " & vbCrLf & vbCrLf _
                                      & "Kopfdaten für die CSV Datei wurde an Ende" & vbCrLf _
                                      & "des Messprogrammes hinzugefügt." & vbCrLf & vbCrLf _
                                      & "Bitte kopieren Sie die Gruppe an jede beliebige Stelle ihrer Wahl.")
                        ' The label names TELRILIN_CSVFILEHEADER_S and TELRILIN_CSVFILEHEADER_E appear
                        ' literally in the text, indented by two spaces. They are written the same
                        ' in both branches.
                        .AddResource("Exception_TELRILIN_CSVFILEHEADER_TooManyCommands", "TELRILIN_CSVFILEHEADER" & vbCrLf & vbCrLf _
                                                                                   & "Zu viele Befehle zwischen dem Startlabel" & vbCrLf & vbCrLf _
                                                                                   & "  TELRILIN_CSVFILEHEADER_S" & vbCrLf & vbCrLf _
                                                                                   & "und dem Endelabel " & vbCrLf & vbCrLf _
                                                                                   & "  TELRILIN_CSVFILEHEADER_E")
                        ' This key and the next differ only in the start label (_S) against the
                        ' end label (_E). Each text begins with the group name and a blank line,
                        ' and then gives the label on its own indented line.
                        .AddResource("Exception_TELRILIN_CSVFILEHEADER_S_LabelIsMissing", "TELRILIN_CSVFILEHEADER" & vbCrLf & vbCrLf _
                                                                                & "Das Startlabel" & vbCrLf & vbCrLf _
                                                                                & "  TELRILIN_CSVFILEHEADER_S" & vbCrLf & vbCrLf _
                                                                                & "ist nicht vorhanden.")
                        .AddResource("Exception_TELRILIN_CSVFILEHEADER_E_LabelIsMissing", "TELRILIN_CSVFILEHEADER" & vbCrLf & vbCrLf _
                                       & "Das Endelabel" & vbCrLf & vbCrLf _
                                       & "  TELRILIN_CSVFILEHEADER_E" & vbCrLf & vbCrLf _
                                       & "ist nicht vorhanden.")
                        ' The caption and message for the structure error are two separate keys,
                        ' ".Caption" and ".Message". A caller that shows a message box has to read
                        ' both.
                        .AddResource("Messagebox_Strukturfehler.Caption", "Strukturfehler")
                        .AddResource("Messagebox_Strukturfehler.Message", "Das Messprogamm enthält einen strukturellen Fehler." & vbCrLf & vbCrLf _
                                   & "Bitte den Fehler entfernen.")

                    End With
                ' Case Else catches every code except "de". That is why English is the fallback
                ' here, while the other methods add nothing for an unknown code.
                Case Else
                    With w
                        .AddResource("Messagebox_WriteCSVFile.Caption", "Write CSV File")
                        .AddResource("Messagebox_TELRILIN_CSVFILEHEADER_GROUP", "The group 'TELRILIN_CSVFILEHEADER_GROUP' with the" & vbCrLf & vbCrLf _
                                       & "information for the header of the CSV file has" & vbCrLf _
                                       & "been added at the end of your part program." & vbCrLf & vbCrLf _
                                       & "Please copy the group to any location of your choise.")
                        ' The line breaks and the two-space indentation before each label name
                        ' match the German branch, so the texts keep the same layout in both
                        ' languages.
                        .AddResource("Exception_TELRILIN_CSVFILEHEADER_TooManyCommands", "TELRILIN_CSVFILEHEADER" & vbCrLf & vbCrLf _
                                                                           & "Too many commands between the Startlabel" & vbCrLf & vbCrLf _
                                                                           & "  TELRILIN_CSVFILEHEADER_S" & vbCrLf & vbCrLf _
                                                                           & "and the Endlabel " & vbCrLf & vbCrLf _
                                                                           & "  TELRILIN_CSVFILEHEADER_E")
                        .AddResource("Exception_TELRILIN_CSVFILEHEADER_S_LabelIsMissing", "TELRILIN_CSVFILEHEADER" & vbCrLf & vbCrLf _
                                                                        & "The Start label" & vbCrLf & vbCrLf _
                                                                        & "  TELRILIN_CSVFILEHEADER_S" & vbCrLf & vbCrLf _
                                                                        & "has not been found.")
                        .AddResource("Exception_TELRILIN_CSVFILEHEADER_E_LabelIsMissing", "TELRILIN_CSVFILEHEADER" & vbCrLf & vbCrLf _
                                       & "The End label" & vbCrLf & vbCrLf _
                                       & "  TELRILIN_CSVFILEHEADER_E" & vbCrLf & vbCrLf _
                                       & "has not been found.")
                        .AddResource("Messagebox_Strukturfehler.Caption", "Error in Structure")
                        .AddResource("Messagebox_Strukturfehler.Message", "An error was found in the part program structure." & vbCrLf & vbCrLf _
                                   & "Please resolve the error.")
                    End With

            End Select

        End Sub

        ''' <summary>
        ''' Adds the captions for four buttons. The key names end in ".Text", the form used for a
        ''' control's Text property. Only "de", "gb" and "cz" write entries.
        ''' </summary>
        Public Sub Localize_Buttons(ByVal w As System.Resources.ResXResourceWriter, ByVal sLang As String)
            Select Case sLang
                Case "de"
                    With w
                        ' "Ok" is the same in all three branches. It is still written in each so
                        ' that every generated language has the key.
                        .AddResource("btn_Ok.Text", "Ok")
                        .AddResource("btn_Cancel.Text", "Abbruch")
                        .AddResource("btn_Close.Text", "Schließen")
                        .AddResource("btn_PrintList.Text", "Drucke Liste")
                    End With

                Case "gb"
                    With w
                        .AddResource("btn_Ok.Text", "Ok")
                        .AddResource("btn_Cancel.Text", "Cancel")
                        .AddResource("btn_Close.Text", "Close")
                        .AddResource("btn_PrintList.Text", "Print List")
                    End With

                Case "cz"
                    With w
                        .AddResource("btn_Ok.Text", "Ok")
                        .AddResource("btn_Cancel.Text", "Přerušit")
                        .AddResource("btn_Close.Text", "Zavřít")
                        .AddResource("btn_PrintList.Text", "Tisk seznamu")
                    End With
            End Select
        End Sub

    End Class

    ''' <summary>
    ''' Creates the error, warning and question texts shown while data is written. Create is Shared,
    ''' so it is called on the class without making an instance.
    ''' </summary>
    Friend Class ErrorsWarningsMessages
        ''' <summary>
        ''' Unlike the StringRes methods, this one wraps the writes in Try/Catch. A failure in
        ''' AddResource is shown to the user and not passed up, so the caller goes on as if the call
        ''' had succeeded. Entries added before the failure are not removed.
        ''' </summary>
        Public Shared Sub Create(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            ' The string is built once before the Try block and used only as the caption of the
            ' error box. With these arguments it is always "ValidationErrorMessages - Sub New()".
            Dim Error_Source As String = String.Format("{0} - {1}", "ValidationErrorMessages", "Sub New()")
            Try

                ' Only "de", "gb" and "cz" add entries. For any other code the Try block finishes
                ' without writing anything and without an error.
                Select Case sLanguage
                    Case "de"
                        With w
                            ' The prefix of each key marks how its text is used: Error_, Message_,
                            ' Caption_ or Question_. The set of keys is the same in all three
                            ' branches.
                            .AddResource("Error_StandardpartIsMissing", "Normteil nicht vorhanden")
                            .AddResource("Error_FeatureExistsMoreThanOnce", "Das Element ist mehr als einmal vorhanden")
                            .AddResource("Message_StandardpartDefinedByParameter", "Normteil definiert über Parameter")
                            .AddResource("Error_FeatureCannotBeWritten", "Element kann nicht geschrieben werden")
                            .AddResource("Caption_ErrorDuringImport", "Fehler beim Schreiben")
                            .AddResource("Question_DoYouWantToContinue", "Möchten Sie fortfahren?")

                        End With 'w
                    Case "gb"
                        With w
                            .AddResource("Error_StandardpartIsMissing", "Standardpart is missing")
                            .AddResource("Error_FeatureExistsMoreThanOnce", "The feature exists more than once")
                            .AddResource("Message_StandardpartDefinedByParameter", "Standard part defined by parameters")
                            .AddResource("Error_FeatureCannotBeWritten", "Feature cannot be written")
                            .AddResource("Caption_ErrorDuringImport", "Error when writing")
                            .AddResource("Question_DoYouWantToContinue", "Do you want to continue?")

                        End With 'w
                    Case "cz"
                        With w
                            .AddResource("Error_StandardpartIsMissing", "Chybí standardní část")
                            .AddResource("Error_FeatureExistsMoreThanOnce", "Funkce je přítomna více než jednou")
                            .AddResource("Message_StandardpartDefinedByParameter", "Standardní část definovaná parametry")
                            .AddResource("Error_FeatureCannotBeWritten", "Položku nelze napsat")
                            .AddResource("Caption_ErrorDuringImport", "Chyba při psaní")
                            .AddResource("Question_DoYouWantToContinue", "Chceš pokračovat?")


                        End With 'w
                End Select


            Catch ex As Exception
                ' This is the WPF MessageBox with an OK button and the exclamation icon. It blocks
                ' until the user closes it, and then Create returns normally.
                System.Windows.MessageBox.Show(ex.Message, Error_Source, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

        End Sub


    End Class

    ''' <summary>
    ''' Creates the error texts for input validation in the three known languages. It uses the same
    ''' Try/Catch pattern as ErrorsWarningsMessages, so failures show a message box and are not
    ''' rethrown.
    ''' </summary>
    Friend Class ValidationErrorMessages
        Public Shared Sub Create(ByRef w As System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            ' Gives the same caption text as in ErrorsWarningsMessages.Create,
            ' "ValidationErrorMessages - Sub New()".
            Dim Error_Source As String = String.Format("{0} - {1}", "ValidationErrorMessages", "Sub New()")
            Try

                Select Case sLanguage
                    Case "de"
                        With w
                            ' The key name contains the non-ASCII character "ü". A lookup must use
                            ' the same characters, so a spelling with "ue" would be a different
                            ' key.
                            .AddResource("SternIstKeinGültigesZeichen.ErrorMessage", "'*' ist kein gültiges Zeichen")
                            .AddResource("DiesesNormteilIstBereitsVorhanden.ErrorMessage", "Diese Normteil ist bereits vorhanden")

                        End With 'w
                    Case "gb"
                        With w
                            .AddResource("SternIstKeinGültigesZeichen.ErrorMessage", "'*' is not a valid character")
                            ' The key names keep their German wording in every branch. Only the
                            ' stored texts change with the language.
                            .AddResource("DiesesNormteilIstBereitsVorhanden.ErrorMessage", "This standard part alsready exists")

                        End With 'w
                    Case "cz"
                        With w
                            .AddResource("SternIstKeinGültigesZeichen.ErrorMessage", "'*' není platný znak")
                            .AddResource("DiesesNormteilIstBereitsVorhanden.ErrorMessage", "Tato standardní část již existuje")

                        End With 'w
                End Select


            Catch ex As Exception
                ' Same handling as in ErrorsWarningsMessages: the message is shown and Create
                ' returns, so the caller cannot tell that an entry is missing.
                System.Windows.MessageBox.Show(ex.Message, Error_Source, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End Try

        End Sub


    End Class

End Namespace

Namespace Localize


    ''' <summary>
    ''' A Friend Module, so Localize_IppDmsFileOpen is shared and can be called without
    ''' qualification inside the assembly, like the StringRes methods but without an instance.
    ''' </summary>
    Friend Module Module_Dialogs
        ''' <summary>
        ''' Adds the filter, title and routine-filter texts for opening an XML file. Only the three
        ''' known codes write entries, and the writer is passed ByRef but not reassigned.
        ''' </summary>
        Public Sub Localize_IppDmsFileOpen(ByRef w As Global.System.Resources.ResXResourceWriter, ByVal sLanguage As String)
            Select Case sLanguage
                Case "de"
                    With w
                        ' The filter follows the file-dialog Filter format of description|pattern
                        ' pairs, with a semicolon between several patterns. For example,
                        ' "Xml-Dateien (*.xml;*.txt)|*.xml;*.txt|Alle Dateien (*.*)|*.*" gives two
                        ' choices: one matching .xml and .txt files and one matching all files.
                        ' The patterns must be identical in every branch, and only the
                        ' descriptions change.
                        .AddResource("IppDmsFileOpen.Filter", "Xml-Dateien (*.xml;*.txt)|*.xml;*.txt|Alle Dateien (*.*)|*.*")
                        .AddResource("IppDmsFileOpen.Title", "Öffnen XML (I++DMS) Datei")
                        ' This filter value is a description only, with no '|' pattern part, the
                        ' same as SaveAsDialog_SelectFUMFile.Filter.
                        .AddResource("SectionCutPrgFileOpenFilter.Filter", "PC-DMIS Messroutine")
                    End With 'w
                Case "gb"
                    With w
                        .AddResource("IppDmsFileOpen.Filter", "Xml file (*.xml;*.txt)|*.xml;*.txt|All files (*.*)|*.*")
                        .AddResource("IppDmsFileOpen.Title", "Open XML (I++DMS) file")
                        .AddResource("SectionCutPrgFileOpenFilter.Filter", "PC-DMIS measurement routine")
                    End With 'w
                Case "cz"
                    With w
                        ' In the Czech filter only the first description is translated. The
                        ' "|"-separated patterns stay identical to the other branches, so file
                        ' matching is the same in every language.
                        .AddResource("IppDmsFileOpen.Filter", "Soubor XML (*.xml;*.txt)|*.xml;*.txt|All files (*.*)|*.*")
                        .AddResource("IppDmsFileOpen.Title", "Otevřít soubor XML (I++DMS)")
                        .AddResource("SectionCutPrgFileOpenFilter.Filter", "PC-DMIS měřicí rutina")


                    End With 'w

            End Select
        End Sub

    End Module
End Namespace
