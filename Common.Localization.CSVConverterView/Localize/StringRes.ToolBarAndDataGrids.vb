Imports System.Resources

Namespace Localize

    Partial Public Class StringRes

        ''' <summary>
        ''' Writes every main-toolbar, change-manager and match-analysis text for one language into
        ''' the given writer. This method never calls Generate or Close, so the caller owns the
        ''' writer and must finish it afterwards. A ResXResourceWriter that has already been
        ''' generated throws InvalidOperationException on AddResource. When sLang matches no branch,
        ''' w is never touched, so even a null writer passes without an error. Calling this twice
        ''' with the same writer adds every key a second time.
        ''' </summary>
        Public Sub Localize_ToolBar_Main(ByVal w As ResXResourceWriter, ByVal sLang As String)

            ' Only the codes "de", "gb" and "cz" match. Any other code falls through the Select
            ' Case and writes nothing, and so does Nothing, which Visual Basic compares as an
            ' empty string. The resource file then lacks every key below. These codes are not
            ' culture names such as "en" or "cs", so the caller must pass these three spellings.
            Select Case sLang
                ' All three branches write the same keys in the same order, so each language file
                ' carries the same set of names. A key added to one branch needs a counterpart in
                ' the other two, or that language's file has no entry for it.
                Case "de"
                    ' The keys are interpolated strings without any holes, so they read as plain
                    ' text. A literal brace added to a key would have to be doubled, or it would
                    ' be taken as the start of an expression.
                    w.AddResource($"Button_CSVDateiEinlesen.ToolTip", "CSV Datei einlesen")
                    ' Button_AddGroupCommands, Button_DeleteAllGroupCommands,
                    ' Button_ExpandAllGroupCommands and Button_CollapseAllGroupCommands form one
                    ' set for the group commands of the measurement program. In every branch they
                    ' come straight after the CSV import key. A new group action is easiest to
                    ' keep in step across the three languages if it goes into this run at the same
                    ' place in each branch.
                    w.AddResource($"Button_AddGroupCommands.ToolTip", "Gruppen ins Messprogramm hinzufügen")
                    w.AddResource($"Button_DeleteAllGroupCommands.ToolTip", "Alle vorhandenen Gruppen im Messprogramm löschen")
                    w.AddResource($"Button_ExpandAllGroupCommands.ToolTip", "Alle Gruppen öffnen")
                    w.AddResource($"Button_CollapseAllGroupCommands.ToolTip", "Alle Gruppen schließen")
                    ' The two MenuItem_ keys keep the MenuItem_ prefix in their names, although
                    ' they also end in .ToolTip. The token MEAS/CIRCLE is written unchanged in the
                    ' German, English and Czech texts, so a translation keeps that token as it is
                    ' and changes only the words around it.
                    w.AddResource($"MenuItem_AddWorkplaneToMEASCIRCLECommands.ToolTip", "Hinzufügen der Arbeitsebene zu allen MEAS/CIRCLE Anweisungen")
                    w.AddResource($"MenuItem_DeleteAllStructurLabels.ToolTip", "Alle vorhandenen Struktur-Sprungmarken im Messprogramm löschen")
                    ' AnzeigemodusKommentare holds the toggle text. The next two keys split the
                    ' full-screen mode into an Ein text that switches it on and an Aus text that
                    ' switches it off. In each branch the "on" wording belongs under Ein and the
                    ' "off" wording under Aus, and swapping them would show the wrong tooltip for
                    ' each state.
                    w.AddResource($"AnzeigemodusKommentare.ToolTip", "Anzeigemodus für Kommentare umschalten")
                    w.AddResource($"KommentareInVollbildAnzeigenEin.ToolTip", "Vollbild Anzeigemodus für Kommentare einschalten")
                    w.AddResource($"KommentareInVollbildAnzeigenAus.ToolTip", "Vollbild Anzeigemodus für Kommentare ausschalten")
                    w.AddResource($"Button_AutomationImportToPCD.ToolTip", "Elemente nach PC-DMIS importieren")
                    w.AddResource($"Button_SelectByLikeOperator.ToolTip", "Selektieren mittels Like-Operator")
                    w.AddResource($"Button_VerifyTheSelectedFeatures.ToolTip", "Überprüfen der Elemente")
                    ' Button_ChangeManagerVerify and Button_ChangeManagerUpdate are a pair. The
                    ' first text speaks of validating the features and the second of updating the
                    ' marked ones. They are the only Button_ keys whose names mention the change
                    ' manager, and they are separate from the thirty ChangeManager_ keys further
                    ' down.
                    w.AddResource($"Button_ChangeManagerVerify.ToolTip", "Valdiere die Elemente mit dem Änderungsmanager")
                    w.AddResource($"Button_ChangeManagerUpdate.ToolTip", "Markierte Elemente mit Änderungsmanager aktualisieren")
                    w.AddResource($"Button_SelectStandardPart.ToolTip", "Normteil auswählen")
                    ' ComboBox_ShowByCarSide names the selector itself. The seven ComboBoxItem_
                    ' keys that follow name its entries: both sides, left, right, centre, unique,
                    ' type 3 and type 4. A new entry needs its own ComboBoxItem_ key in all three
                    ' branches, because no entry text is derived from another.
                    w.AddResource($"ComboBox_ShowByCarSide.ToolTip", "Anzeige nach Fahrzeugseite")
                    w.AddResource($"ComboBoxItem_ShowBothCarSides.ToolTip", "Alle Elemente anzeigen")
                    ' The axis hints (Y-), (Y+) and (Y=0) are identical in every language. Left
                    ' goes with negative Y, right with positive Y, and the centre with Y equal to
                    ' zero, so a translation must keep the hint matching its side.
                    w.AddResource($"ComboBoxItem_ShowLeftCarSide.ToolTip", "Linke Fahrzeugseite anzeigen (Y-)")
                    w.AddResource($"ComboBoxItem_ShowRightCarSide.ToolTip", "Rechte Fahrzeugseite anzeigen (Y+)")
                    w.AddResource($"ComboBoxItem_ShowCenterCarSide.ToolTip", "Fahrzeugmitte anzeigen (Y=0)")
                    w.AddResource($"ComboBoxItem_ShowUniqueFeatures.ToolTip", "Einzigartige Elemente anzeigen (unsymmetrisch)")
                    w.AddResource($"ComboBoxItem_ShowTypeThreeFeatures.ToolTip", "Typ 3 Elemente anzeigen")
                    w.AddResource($"ComboBoxItem_ShowTypeFourFeatures.ToolTip", "Typ 4 Elemente anzeigen")
                    ' The single quotes around PO are ordinary characters in a Visual Basic string
                    ' literal and need no escaping; only a double quote inside the text would have
                    ' to be written twice. Both Button_Write keys quote PO the same way in every
                    ' branch.
                    w.AddResource($"Button_WriteAlignmentAsPOVectorPoints.ToolTip", "Schreibe Ausrichtung mit 'PO' Vektorpunkten")
                    w.AddResource($"Button_WriteEinstellpunkteAsPOVectorPoints.ToolTip", "Schreibe Einstellpunkte mit 'PO' Vektorpunkten")
                    ' Button_PCDVisible and Button_PCDConnect describe two separate actions, a
                    ' visibility toggle and a connection. Each branch writes both, one after the
                    ' other.
                    w.AddResource($"Button_PCDVisible.ToolTip", "Schaltet PC-DMIS sichtbar")
                    w.AddResource($"Button_PCDConnect.ToolTip", "Verbindung zu PC-DMIS herstellen")
                    w.AddResource($"Button_ShowErrorWarningMessageFeatureOnFeaturesPane.ToolTip", "Auf Elemente-Panel anzeigen")
                    ' Button_ClearAllFilters is the last of the toolbar button texts in every
                    ' branch. The keys after it belong to the change manager and to the match
                    ' analysis.
                    w.AddResource($"Button_ClearAllFilters.ToolTip", "Alle Filter entfernen")
                    ' The ChangeManager_ keys hold single labels and messages, yet they keep the
                    ' .ToolTip suffix. That suffix is part of the key name and has to stay exactly
                    ' as written in all three branches.
                    w.AddResource($"ChangeManager_Feature.ToolTip", "Element")
                    ' ChangeManager_Feature, ChangeManager_Dimension and ChangeManager_Alignment
                    ' are one-word labels. The German branch gives Element, Merkmal and
                    ' Ausrichtung, and the other two branches keep the same three meanings in the
                    ' same order.
                    w.AddResource($"ChangeManager_Dimension.ToolTip", "Merkmal")
                    w.AddResource($"ChangeManager_Alignment.ToolTip", "Ausrichtung")
                    ' ChangeManager_Nominal and ChangeManager_Nennwert are separate keys that
                    ' carry the same meaning in every branch. Both are written, so editing or
                    ' renaming one leaves the other unchanged.
                    w.AddResource($"ChangeManager_Nominal.ToolTip", "Nennwert")
                    ' These two kinds of IsMissing key keep the tokens Fides and IXVIVANIpp
                    ' unchanged in every language. The label key speaks of a missing label and the
                    ' comment key of missing comments, so the two IXVIVANIpp messages must not be
                    ' swapped when they are edited.
                    w.AddResource($"ChangeManager_FidesCommentIsMissing.ToolTip", "Fides Definition fehlt")
                    w.AddResource($"ChangeManager_IXVIVANIppFeatureLabelIsMissing.ToolTip", "IXVIVANIpp Sprungmarke fehlt")
                    w.AddResource($"ChangeManager_IXVIVANIppFeatureCommentIsMissing.ToolTip", "IXVIVANIpp Elementkommentare fehlen")
                    ' ChangeManager_Current is the actual-value label and sits next to the Theo
                    ' and Targ vector labels. Those two labels keep the words Theo and Targ in all
                    ' three branches, so only the word for vector changes between languages.
                    w.AddResource($"ChangeManager_Current.ToolTip", "Aktuell")
                    w.AddResource($"ChangeManager_TheoVector.ToolTip", "Theo Vektor")
                    w.AddResource($"ChangeManager_TargVector.ToolTip", "Targ Vektor")
                    ' The two suffix values carry their own parentheses, for example (Nenn) and
                    ' (Ziel) in German and (Theo) and (Targ) in English. The brackets therefore
                    ' come from the resource itself, and a translation has to keep them.
                    w.AddResource($"ChangeManager_TheoSuffix.ToolTip", "(Nenn)")
                    w.AddResource($"ChangeManager_TargSuffix.ToolTip", "(Ziel)")
                    ' Five vector labels follow: surface, plane, report, slot and Kanten. The key
                    ' names stay as written even where the text differs from them.
                    ' ChangeManager_SlotVector, for instance, reads Richtungsvektor in German and
                    ' Angle vector in English.
                    w.AddResource($"ChangeManager_SurfaceVector.ToolTip", "Flächenvektor")
                    w.AddResource($"ChangeManager_PlaneVector.ToolTip", "Ebenenvektor")
                    w.AddResource($"ChangeManager_ReportVector.ToolTip", "Reportvektor")
                    w.AddResource($"ChangeManager_SlotVector.ToolTip", "Richtungsvektor")
                    w.AddResource($"ChangeManager_KantenVector.ToolTip", "Kantenvektor")
                    w.AddResource($"ChangeManager_Axis.ToolTip", "Achse")
                    w.AddResource($"ChangeManager_Nennwert.ToolTip", "Nennwert")
                    ' The next five messages report a missing or wrong item: axis, dimension,
                    ' comment and KFeld, then a wrong feature name in a tracefield command. Their
                    ' texts are whole phrases rather than labels, and they carry no placeholders,
                    ' so nothing is formatted into them.
                    w.AddResource($"ChangeManager_AxisIsMissing.ToolTip", "Achse fehlt")
                    w.AddResource($"ChangeManager_DimensionIsMissing.ToolTip", "Merkmal fehlt")
                    w.AddResource($"ChangeManager_CommentIsMissing.ToolTip", "Kommentar fehlt")
                    w.AddResource($"ChangeManager_KFieldIsMissing.ToolTip", "KFeld fehlt")
                    w.AddResource($"ChangeManager_WrongFeatureIDInTracefieldCommand.ToolTip", "Falscher Elementname in Tracefield Anweisung")
                    w.AddResource($"ChangeManager_DimensionIDDoesNotMatch.ToolTip", "Der Merkmalname passt nicht zum Elementnamen")
                    w.AddResource($"ChangeManager_TargCoord.ToolTip", "Zielkoord")
                    ' ChangeManager_RTAxisIsMandatory and ChangeManager_NotSupportedFeature are
                    ' further messages. Like every value in this method, they are stored as plain
                    ' strings through the AddResource(String, String) overload, with no formatting
                    ' applied.
                    w.AddResource($"ChangeManager_RTAxisIsMandatory.ToolTip", "RT Achse is Pflicht für umgekehrte Elemente")
                    w.AddResource($"ChangeManager_NotSupportedFeature.ToolTip", "Änderungsmanagement - Element wird nicht unterstützt")
                    ' ChangeManager_Thickness and ChangeManager_ThicknessType close the run of
                    ' thirty ChangeManager_ keys, which runs from ChangeManager_Feature to here in
                    ' every branch.
                    w.AddResource($"ChangeManager_Thickness.ToolTip", "Materialstärke")
                    w.AddResource($"ChangeManager_ThicknessType.ToolTip", "Typ")
                    ' These four keys end in .ToolTipText instead of .ToolTip. The suffix is part
                    ' of the resource name, so the two forms are distinct keys and cannot be
                    ' swapped or merged.
                    w.AddResource($"Button_AutoMappenFeatureByCoordinates.ToolTipText", "Elemente Abgleichen über Elementnamen und Koordinaten")
                    w.AddResource($"Button_UpdatePPWithMappedFeatures.ToolTipText", "Markierte Elemente im Messprogramm aktualisieren")
                    w.AddResource($"OpenFeatureDialog.ToolTipText", "Öffnet den Element-Dialog in PC-DMIS")
                    w.AddResource($"MoveCursorToFeature.ToolTipText", "Einfügemarke zum Element bewegen")
                    ' The three ESFMatchCAD_ keys describe the match analysis: the length of the
                    ' distance that was examined, the number of points examined and the step width
                    ' between them. They end each branch. A call with "gb" therefore writes 67
                    ' keys in total, the last being ESFMatchCAD_StepWidth, while a call with "en"
                    ' writes none.
                    w.AddResource($"ESFMatchCAD_SearchDistance.ToolTip", "Länge der Strecke die untersucht wurde")
                    w.AddResource($"ESFMatchCAD_NumberOfHits.ToolTip", "Anzahl der untersuchten Punkte")
                    w.AddResource($"ESFMatchCAD_StepWidth.ToolTip", "Schrittweite zwischen den untersuchten Punkten")
                ' The English branch repeats the 67 keys of the German one in the same order; only
                ' the values differ. Lining up two branches key by key is the quickest check that
                ' none is missing.
                Case "gb"
                    w.AddResource($"Button_CSVDateiEinlesen.ToolTip", "Import CSV file")
                    w.AddResource($"Button_AddGroupCommands.ToolTip", "Add group commands to the part program")
                    w.AddResource($"Button_DeleteAllGroupCommands.ToolTip", "Delete all group commands from the measurement routine")
                    w.AddResource($"Button_ExpandAllGroupCommands.ToolTip", "Expand all group commands")
                    w.AddResource($"Button_CollapseAllGroupCommands.ToolTip", "Collapse all group commands")
                    w.AddResource($"MenuItem_AddWorkplaneToMEASCIRCLECommands.ToolTip", "Add workplane to all MEAS/CIRCLE commands")
                    w.AddResource($"MenuItem_DeleteAllStructurLabels.ToolTip", "Delete all structur labels from the measurement routine")
                    w.AddResource($"AnzeigemodusKommentare.ToolTip", "Toggle the display mode for comment commands")
                    w.AddResource($"KommentareInVollbildAnzeigenEin.ToolTip", "Enable full display mode for comment commands")
                    w.AddResource($"KommentareInVollbildAnzeigenAus.ToolTip", "Disable full display mode for comment commands")
                    w.AddResource($"Button_AutomationImportToPCD.ToolTip", "Import features to PC-DMIS")
                    w.AddResource($"Button_SelectByLikeOperator.ToolTip", "Select using the Like-Operator")
                    w.AddResource($"Button_VerifyTheSelectedFeatures.ToolTip", "Verify the selected features")
                    w.AddResource($"Button_ChangeManagerVerify.ToolTip", "Validate features with change manager")
                    w.AddResource($"Button_ChangeManagerUpdate.ToolTip", "Update marked features with change manager")
                    w.AddResource($"Button_SelectStandardPart.ToolTip", "Select standardpart")
                    w.AddResource($"ComboBox_ShowByCarSide.ToolTip", "Show by car side")
                    w.AddResource($"ComboBoxItem_ShowBothCarSides.ToolTip", "Show all features")
                    w.AddResource($"ComboBoxItem_ShowLeftCarSide.ToolTip", "Show left car side (Y-)")
                    w.AddResource($"ComboBoxItem_ShowRightCarSide.ToolTip", "Show right car side (Y+)")
                    w.AddResource($"ComboBoxItem_ShowCenterCarSide.ToolTip", "Show midline car (Y=0)")
                    w.AddResource($"ComboBoxItem_ShowUniqueFeatures.ToolTip", "Show unique features (unsymmetric)")
                    w.AddResource($"ComboBoxItem_ShowTypeThreeFeatures.ToolTip", "Show type 3 features")
                    w.AddResource($"ComboBoxItem_ShowTypeFourFeatures.ToolTip", "Show type 4 features")
                    w.AddResource($"Button_WriteAlignmentAsPOVectorPoints.ToolTip", "Write alignment with 'PO' vector points")
                    w.AddResource($"Button_WriteEinstellpunkteAsPOVectorPoints.ToolTip", "Write fixturing point with 'PO' vector points")
                    w.AddResource($"Button_PCDVisible.ToolTip", "Toggle PC-DMIS to visible")
                    w.AddResource($"Button_PCDConnect.ToolTip", "Connect with PC-DMIS")
                    w.AddResource($"Button_ShowErrorWarningMessageFeatureOnFeaturesPane.ToolTip", "Show on features panel")
                    w.AddResource($"Button_ClearAllFilters.ToolTip", "Clear all filter")
                    w.AddResource($"ChangeManager_Feature.ToolTip", "Feature")
                    w.AddResource($"ChangeManager_Dimension.ToolTip", "Dimension")
                    w.AddResource($"ChangeManager_Alignment.ToolTip", "Alignment")
                    w.AddResource($"ChangeManager_Nominal.ToolTip", "Nominal")
                    w.AddResource($"ChangeManager_FidesCommentIsMissing.ToolTip", "Fides definition is missing")
                    w.AddResource($"ChangeManager_IXVIVANIppFeatureLabelIsMissing.ToolTip", "IXVIVANIpp label is missing")
                    w.AddResource($"ChangeManager_IXVIVANIppFeatureCommentIsMissing.ToolTip", "IXVIVANIpp feature comments are missing")
                    w.AddResource($"ChangeManager_Current.ToolTip", "Actual")
                    w.AddResource($"ChangeManager_TheoVector.ToolTip", "Theo vector")
                    w.AddResource($"ChangeManager_TargVector.ToolTip", "Targ vector")
                    ' The English suffixes (Theo) and (Targ) reuse the abbreviations already used
                    ' in the English vector labels above, rather than translating the German Nenn
                    ' and Ziel.
                    w.AddResource($"ChangeManager_TheoSuffix.ToolTip", "(Theo)")
                    w.AddResource($"ChangeManager_TargSuffix.ToolTip", "(Targ)")
                    w.AddResource($"ChangeManager_SurfaceVector.ToolTip", "Surface vector")
                    w.AddResource($"ChangeManager_PlaneVector.ToolTip", "Plane vector")
                    w.AddResource($"ChangeManager_ReportVector.ToolTip", "Report vector")
                    w.AddResource($"ChangeManager_SlotVector.ToolTip", "Angle vector")
                    w.AddResource($"ChangeManager_KantenVector.ToolTip", "Edge vektor")
                    w.AddResource($"ChangeManager_Axis.ToolTip", "Axis")
                    w.AddResource($"ChangeManager_Nennwert.ToolTip", "Nominal")
                    w.AddResource($"ChangeManager_AxisIsMissing.ToolTip", "axis is missing")
                    w.AddResource($"ChangeManager_DimensionIsMissing.ToolTip", "Dimension is missing")
                    w.AddResource($"ChangeManager_CommentIsMissing.ToolTip", "Comment is missing")
                    w.AddResource($"ChangeManager_KFieldIsMissing.ToolTip", "KField is missing")
                    w.AddResource($"ChangeManager_WrongFeatureIDInTracefieldCommand.ToolTip", "Wrong feature name in tracefield command")
                    w.AddResource($"ChangeManager_DimensionIDDoesNotMatch.ToolTip", "Dimension name does not match with feature name")
                    w.AddResource($"ChangeManager_TargCoord.ToolTip", "Targ Coord")
                    w.AddResource($"ChangeManager_RTAxisIsMandatory.ToolTip", "RT axis is mandatory for flipped features")
                    w.AddResource($"ChangeManager_NotSupportedFeature.ToolTip", "Change management - Feature is not supported")
                    w.AddResource($"ChangeManager_Thickness.ToolTip", "Thickness")
                    w.AddResource($"ChangeManager_ThicknessType.ToolTip", "Type")
                    ' The four .ToolTipText keys sit in the same place as in the German branch,
                    ' right before the ESFMatchCAD_ keys.
                    w.AddResource($"Button_AutoMappenFeatureByCoordinates.ToolTipText", "Map features by feature name and coordinates")
                    w.AddResource($"Button_UpdatePPWithMappedFeatures.ToolTipText", "Update selected features in measurement routine")
                    w.AddResource($"OpenFeatureDialog.ToolTipText", "Opens the feature dialog in PC-DMIS")
                    w.AddResource($"MoveCursorToFeature.ToolTipText", "Move cursor to feature")
                    w.AddResource($"ESFMatchCAD_SearchDistance.ToolTip", "Lenght of the analyzed distance")
                    w.AddResource($"ESFMatchCAD_NumberOfHits.ToolTip", "Number of analyzed points")
                    w.AddResource($"ESFMatchCAD_StepWidth.ToolTip", "Step width between the analyzed points")
                ' The Czech branch writes the same 67 keys as the other two. Under Visual Basic's
                ' default Option Compare Binary, Select Case compares the code case-sensitively,
                ' so "CZ" or "cs" would write nothing.
                Case "cz"
                    w.AddResource($"Button_CSVDateiEinlesen.ToolTip", "Import souboru CSV")
                    ' The Czech values contain characters such as ř, ě and ů. They are ordinary
                    ' Unicode text in the string literal and reach the writer as such, so the
                    ' source file has to stay in an encoding that keeps these characters.
                    w.AddResource($"Button_AddGroupCommands.ToolTip", "Přidat skupiny do měřícího programu")
                    w.AddResource($"Button_DeleteAllGroupCommands.ToolTip", "Vymazat skupiny z měřícího programu")
                    w.AddResource($"Button_ExpandAllGroupCommands.ToolTip", "Rozbalit všechny skupiny")
                    w.AddResource($"Button_CollapseAllGroupCommands.ToolTip", "Sbalit všechny skupiny")
                    w.AddResource($"MenuItem_AddWorkplaneToMEASCIRCLECommands.ToolTip", "Přidejte pracovní rovinu ke všem příkazům MEAS/CIRCLE")
                    w.AddResource($"MenuItem_DeleteAllStructurLabels.ToolTip", "Odstraňte všechny štítky struktur z rutiny měření")
                    w.AddResource($"AnzeigemodusKommentare.ToolTip", "Přepnout režim zobrazení na příkazy komentářů")
                    w.AddResource($"KommentareInVollbildAnzeigenEin.ToolTip", "Aktivuje režim zobrazení na celou obrazovku pro příkazy komentářů")
                    w.AddResource($"KommentareInVollbildAnzeigenAus.ToolTip", "Deaktivuje režim zobrazení na celou obrazovku pro příkazy komentářů")
                    w.AddResource($"Button_AutomationImportToPCD.ToolTip", "Importovat prvky do PC-DMIS")
                    w.AddResource($"Button_SelectByLikeOperator.ToolTip", "Vybrat pomocí operátoru Podobné")
                    w.AddResource($"Button_VerifyTheSelectedFeatures.ToolTip", "Ověřit vybrané prvky")
                    w.AddResource($"Button_ChangeManagerVerify.ToolTip", "Ověřte prvky pomocí správce změn")
                    w.AddResource($"Button_ChangeManagerUpdate.ToolTip", "Aktualizovat označené prvky pomocí správce změn")
                    w.AddResource($"Button_SelectStandardPart.ToolTip", "Vybrat standardní díl")
                    w.AddResource($"ComboBox_ShowByCarSide.ToolTip", "Zobrazit dle strany auta")
                    w.AddResource($"ComboBoxItem_ShowBothCarSides.ToolTip", "Zobrazit všechny prvky")
                    w.AddResource($"ComboBoxItem_ShowLeftCarSide.ToolTip", "Zobrazit levou stranu auta (Y-)")
                    w.AddResource($"ComboBoxItem_ShowRightCarSide.ToolTip", "Zobrazit pravou stranu auta (Y+)")
                    w.AddResource($"ComboBoxItem_ShowCenterCarSide.ToolTip", "Zobrazit střední čáru auta (Y=0)")
                    w.AddResource($"ComboBoxItem_ShowUniqueFeatures.ToolTip", "Zobrazit jedinečné prvky (nesymetrické)")
                    w.AddResource($"ComboBoxItem_ShowTypeThreeFeatures.ToolTip", "Zobrazit prvky typu 3")
                    w.AddResource($"ComboBoxItem_ShowTypeFourFeatures.ToolTip", "Zobrazit prvky typu 4")
                    w.AddResource($"Button_WriteAlignmentAsPOVectorPoints.ToolTip", "Zapsat vyrovnání s vektorovými 'PO' body")
                    ' AddResource stores the value exactly as given, so a leading or trailing
                    ' space inside a literal stays part of the resource text.
                    w.AddResource($"Button_WriteEinstellpunkteAsPOVectorPoints.ToolTip", "Zapsat nastavovací body s vektorovými 'PO' body ")
                    w.AddResource($"Button_PCDVisible.ToolTip", "Přepnout PC-DMIS na viditelný")
                    w.AddResource($"Button_PCDConnect.ToolTip", "Připojit se k PC-DMIS")
                    w.AddResource($"Button_ShowErrorWarningMessageFeatureOnFeaturesPane.ToolTip", "Zobrazit na panelu prvků")
                    w.AddResource($"Button_ClearAllFilters.ToolTip", "Vymazat všechny filtry")
                    w.AddResource($"ChangeManager_Feature.ToolTip", "Prvek")
                    w.AddResource($"ChangeManager_Dimension.ToolTip", "Rozměr")
                    w.AddResource($"ChangeManager_Alignment.ToolTip", "Vyrovnání")
                    w.AddResource($"ChangeManager_Nominal.ToolTip", "Nominální")
                    w.AddResource($"ChangeManager_FidesCommentIsMissing.ToolTip", "Definice Fides chybí")
                    w.AddResource($"ChangeManager_IXVIVANIppFeatureLabelIsMissing.ToolTip", "Štítek IXVIVANIpp chybí")
                    w.AddResource($"ChangeManager_IXVIVANIppFeatureCommentIsMissing.ToolTip", "Poznámky k prvku IXVIVANIpp chybí")
                    w.AddResource($"ChangeManager_Current.ToolTip", "Aktuální")
                    w.AddResource($"ChangeManager_TheoVector.ToolTip", "Theo Vektor")
                    w.AddResource($"ChangeManager_TargVector.ToolTip", "Targ Vektor")
                    ' The Czech suffixes (Teor) and (Cíl) keep the parentheses, following the same
                    ' pattern as the German and English suffix values.
                    w.AddResource($"ChangeManager_TheoSuffix.ToolTip", "(Teor)")
                    w.AddResource($"ChangeManager_TargSuffix.ToolTip", "(Cíl)")
                    w.AddResource($"ChangeManager_SurfaceVector.ToolTip", "Plocha vektor")
                    w.AddResource($"ChangeManager_PlaneVector.ToolTip", "Rovinný vektor")
                    w.AddResource($"ChangeManager_ReportVector.ToolTip", "Vektor protokolu")
                    w.AddResource($"ChangeManager_SlotVector.ToolTip", "Úhlový vektor")
                    w.AddResource($"ChangeManager_KantenVector.ToolTip", "Vektor hrany")
                    w.AddResource($"ChangeManager_Axis.ToolTip", "Osa")
                    w.AddResource($"ChangeManager_Nennwert.ToolTip", "Nominální")
                    w.AddResource($"ChangeManager_AxisIsMissing.ToolTip", "Chybí osa")
                    w.AddResource($"ChangeManager_DimensionIsMissing.ToolTip", "Chybí rozměr")
                    w.AddResource($"ChangeManager_CommentIsMissing.ToolTip", "Komentář chybí")
                    w.AddResource($"ChangeManager_KFieldIsMissing.ToolTip", "K-pole chybí")
                    w.AddResource($"ChangeManager_WrongFeatureIDInTracefieldCommand.ToolTip", "Špatný název  prvku v příkazu tracefield")
                    w.AddResource($"ChangeManager_DimensionIDDoesNotMatch.ToolTip", "Název rozměru neodpovídá názvu prvku")
                    w.AddResource($"ChangeManager_TargCoord.ToolTip", "Cílové souř.")
                    w.AddResource($"ChangeManager_RTAxisIsMandatory.ToolTip", "Osa RT je povinná pro převrácené prvky")
                    w.AddResource($"ChangeManager_NotSupportedFeature.ToolTip", "Správce změn - prvek není podporován")
                    w.AddResource($"ChangeManager_Thickness.ToolTip", "Thickness")
                    w.AddResource($"ChangeManager_ThicknessType.ToolTip", "Type")
                    w.AddResource($"Button_AutoMappenFeatureByCoordinates.ToolTipText", "Porovnat prvky pomocí názvů prvků a souřadnic")
                    w.AddResource($"Button_UpdatePPWithMappedFeatures.ToolTipText", "Aktualizovat vybrané prvky v měřícím programu")
                    w.AddResource($"OpenFeatureDialog.ToolTipText", "Opens the feature dialog in PC-DMIS")
                    w.AddResource($"MoveCursorToFeature.ToolTipText", "Move cursor to feature")
                    w.AddResource($"ESFMatchCAD_SearchDistance.ToolTip", "Lenght of the analyzed distance")
                    w.AddResource($"ESFMatchCAD_NumberOfHits.ToolTip", "Number of analyzed points")
                    w.AddResource($"ESFMatchCAD_StepWidth.ToolTip", "Step width between the analyzed points")

            End Select

        End Sub

        ''' <summary>
        ''' Writes the tooltips for the features grid, plus one column header, for one language. As
        ''' in the toolbar method, the writer is left open for the caller, and an unknown or null
        ''' code writes nothing.
        ''' </summary>
        Public Sub Localize_DataGrid_FeaturesAndOperation(ByVal w As ResXResourceWriter, ByVal sLang As String)

            ' Only "de", "gb" and "cz" write anything. Every other value leaves the writer
            ' untouched.
            Select Case sLang
                ' In every branch IndexInPP.ColumnHeader comes first, followed by
                ' IndexInPP.ToolTip and IndexInCSV.ToolTip. The English and Czech branches write
                ' fourteen AddResource calls each, with the same names in the same order.
                Case "de"
                    ' This is the only .ColumnHeader key written here. Its short text differs by
                    ' language: "MP" in German and Czech, "MR" in English. The full wording sits
                    ' in IndexInPP.ToolTip, so the two keys should be changed together.
                    w.AddResource($"IndexInPP.ColumnHeader", "MP")
                    w.AddResource($"IndexInPP.ToolTip", "Index im Messprogramm")
                    w.AddResource($"IndexInCSV.ToolTip", "Index in CSV Datei")
                    w.AddResource($"FeatureID.ToolTip", "Elementname")
                    w.AddResource($"FeatureType.ToolTip", "Elementtyp")
                    ' IsMarkedToWrite, IsMarkedToMap and IsReadyToByMarkedToMap are the tooltips
                    ' for three marking states. Their names stay exactly as written,
                    ' IsReadyToByMarkedToMap included, because a lookup matches the exact key
                    ' string.
                    w.AddResource($"IsMarkedToWrite.ToolTip", "Ist zum Schreiben markiert")
                    w.AddResource($"IsMarkedToMap.ToolTip", "Ist zum Mappen markiert")
                    w.AddResource($"IsReadyToByMarkedToMap.ToolTip", "Kann zum Mappen markiert werden")
                    w.AddResource($"NumberOfReferencedByFeatures.ToolTip", "Index in CSV Datei")
                    w.AddResource($"NumberOfReferencedByFeatures.ToolTip", "Anzahl der Elemente in der Schnittebene")
                    ' IndexInMarkedItems and IndexInSelectedItems are two separate indexes, one
                    ' within the marked items and one within the selection. Their texts must keep
                    ' "marked" and "selected" apart in each language.
                    w.AddResource($"IndexInMarkedItems.ToolTip", "Index in Markierung")
                    w.AddResource($"IndexInSelectedItems.ToolTip", "Index in Auswahl")
                    ' The X, Y and Z tooltips differ only in the axis letter, and each letter must
                    ' match the letter at the start of its key.
                    w.AddResource($"X_Coordinate.ToolTip", "X Koordinate des Elements")
                    w.AddResource($"Y_Coordinate.ToolTip", "Y Koordinate des Elements")
                    w.AddResource($"Z_Coordinate.ToolTip", "Z Koordinate des Elements")
                Case "gb"
                    w.AddResource($"IndexInPP.ColumnHeader", "MR")
                    w.AddResource($"IndexInPP.ToolTip", "Index in measurement routine")
                    w.AddResource($"IndexInCSV.ToolTip", "Index in CSV file")
                    w.AddResource($"FeatureID.ToolTip", "Feature name")
                    w.AddResource($"FeatureType.ToolTip", "Feature typ")
                    w.AddResource($"IsMarkedToWrite.ToolTip", "Is marked to write")
                    w.AddResource($"IsMarkedToMap.ToolTip", "Is marked to map")
                    w.AddResource($"IsReadyToByMarkedToMap.ToolTip", "Can be marked to map")
                    w.AddResource($"NumberOfReferencedByFeatures.ToolTip", "Number of features in the section cut plane ")
                    w.AddResource($"IndexInMarkedItems.ToolTip", "Index in marked")
                    w.AddResource($"IndexInSelectedItems.ToolTip", "Index in selection")
                    w.AddResource($"X_Coordinate.ToolTip", "X coordinate of the feature")
                    w.AddResource($"Y_Coordinate.ToolTip", "Y coordinate of the feature")
                    w.AddResource($"Z_Coordinate.ToolTip", "Z coordinate of the feature")
                ' The Czech branch writes the same fourteen keys as the English one and ends, like
                ' it, with the three coordinate tooltips.
                Case "cz"
                    w.AddResource($"IndexInPP.ColumnHeader", "MP")
                    w.AddResource($"IndexInPP.ToolTip", "Index v měřícím programu")
                    w.AddResource($"IndexInCSV.ToolTip", "Index v CSV souboru")
                    w.AddResource($"FeatureID.ToolTip", "Název prvku")
                    w.AddResource($"FeatureType.ToolTip", "Typ prvku")
                    w.AddResource($"IsMarkedToWrite.ToolTip", "Je označen pro zápis")
                    w.AddResource($"IsMarkedToMap.ToolTip", "Je označen do mapy")
                    w.AddResource($"IsReadyToByMarkedToMap.ToolTip", "Může být označen do mapy")
                    w.AddResource($"NumberOfReferencedByFeatures.ToolTip", "Počet prvků v rovině řezu")
                    w.AddResource($"IndexInMarkedItems.ToolTip", "Index v označených rysech")
                    w.AddResource($"IndexInSelectedItems.ToolTip", "Index ve výběru")
                    w.AddResource($"X_Coordinate.ToolTip", "Souřadnice X prvku")
                    w.AddResource($"Y_Coordinate.ToolTip", "Souřadnice Y prvku")
                    w.AddResource($"Z_Coordinate.ToolTip", "Souřadnice Z prvku")
            End Select

        End Sub

        ''' <summary>
        ''' Writes the tooltips for the alignments grid for one language. The Ausrichtungen prefix
        ''' keeps these keys distinct from similarly named features-grid keys, such as
        ''' NumberOfReferencedByFeatures. That prefix must stay if both sets go into the same file.
        ''' </summary>
        Public Sub Localize_DataGrid_Ausrichtungen(ByVal w As ResXResourceWriter, ByVal sLang As String)

            ' Only "de", "gb" and "cz" write anything. As in the other two methods, each branch
            ' writes the same four keys.
            Select Case sLang
                ' None of these four keys ends in .ColumnHeader, so this method writes tooltips
                ' only. A header text for the alignments grid would need a new .ColumnHeader key,
                ' added in all three branches.
                Case "de"
                    w.AddResource($"AusrichtungenTerminatingConditions.ToolTip", "Abbruchkriterium")
                    w.AddResource($"AusrichtungenIterations.ToolTip", "Iterationen")
                    w.AddResource($"AusrichtungenNumberOfReferencedFeatures.ToolTip", "Anzahl der referenzierten Elemente")
                    w.AddResource($"AusrichtungenTypeOfAlignment.ToolTip", "Typ der Ausrichtung")
                ' The English values give the terminating conditions, the iteration count, the
                ' number of referenced features and the type of alignment, in the same order as
                ' the German branch.
                Case "gb"
                    w.AddResource($"AusrichtungenTerminatingConditions.ToolTip", "Terminating conditions")
                    w.AddResource($"AusrichtungenIterations.ToolTip", "Iterations")
                    w.AddResource($"AusrichtungenNumberOfReferencedFeatures.ToolTip", "Number of referenced features")
                    w.AddResource($"AusrichtungenTypeOfAlignment.ToolTip", "Type of alignment")
                ' When the code is "cz", these four AddResource calls are the method's whole
                ' effect. The writer stays open for the caller's next Localize_ call or for
                ' Generate.
                Case "cz"
                    w.AddResource($"AusrichtungenTerminatingConditions.ToolTip", "Terminating conditions")
                    w.AddResource($"AusrichtungenIterations.ToolTip", "Iterations")
                    w.AddResource($"AusrichtungenNumberOfReferencedFeatures.ToolTip", "Number of referenced features")
                    w.AddResource($"AusrichtungenTypeOfAlignment.ToolTip", "Type of alignment")
            End Select

        End Sub

    End Class

End Namespace
