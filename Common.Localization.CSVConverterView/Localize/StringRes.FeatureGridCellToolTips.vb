Option Explicit On
Option Strict On
Imports System
Imports System.Resources

Namespace Localize
Partial Public Class StringRes

#Region "Methods"

#Region "Local"

  ''' <summary>
  ''' Adds one string resource per tooltip to w through ResXResourceWriter.AddResource(name, value).
  ''' The name is the lookup key and the value is the localized text. The method never reassigns w,
  ''' so passing it ByRef has no visible effect on the caller's variable. Being Private, it can be
  ''' reached only from StringRes code, including the other partial files. The writer must still
  ''' accept resources when this runs, and the caller stays responsible for finishing it. Calling it
  ''' twice with the same language on one writer adds the same names again.
  ''' </summary>
  Private Sub LocalizeTheSelectCSVFeaturesDGV_CellsToolTips(ByRef w As ResXResourceWriter, ByVal sLanguage As String)
    ' Exact string codes choose the branch. A value outside the three cases falls through End
    ' Select and adds nothing. Visual Basic compares a Nothing string as if it were empty, so
    ' Nothing or an empty string also adds nothing.
    Select Case sLanguage
      ' German branch. Its keys must stay character-for-character identical to the keys in the
      ' "gb" and "cz" branches, because a lookup by name matches the exact key. Respelling a key
      ' in one branch only leaves the other languages without that entry.
      Case "de"
        ' Vehicle body-type entries, fourteen in all, from "All Body Types" down to "All Estades".
        ' The same fourteen keys open each branch. "SAV" and "LMV" map to themselves here as well
        ' as in "gb".
        w.AddResource("All Body Types", "Alle Typen")
        w.AddResource("5 Door Saloon", "5 Türer Limosine")
        w.AddResource("3 Door Saloon", "3 Türer Limosine")
        w.AddResource("2 Door Coupe", "2 Türer Coupe")
        w.AddResource("4 Door Saloon", "4 Türer Limosine")
        w.AddResource("4 Door Coupe", "4 Türer Coupe")
        w.AddResource("2 Door Convertible", "2 Türer Cabrio")
        w.AddResource("4 Door Estade", "4 Türer Kombi")
        w.AddResource("Pickup", "Kleinlader")
        w.AddResource("SAV", "SAV")
        w.AddResource("All Saloons", "Alle Limosinen")
        w.AddResource("LMV", "LMV")
        w.AddResource("2 Door Van", "2 Door Kastenwagen")
        w.AddResource("All Estades", "Alle Kombis")
        ' Side and position labels, followed by the "Unique Feature" label.
        w.AddResource("Right", "Rechts")
        w.AddResource("Left", "Links")
        w.AddResource("Centerline", "Fahrzeugmitte")
        w.AddResource("Unique Feature", "Einzigartiges Element")
        ' This key is an identifier-style name, not display text, so it cannot double as its own
        ' fallback text. The value is built from three lines joined with vbCrLf, and the resource
        ' stores the line breaks as part of the string.
        w.AddResource("FeatureSequenceLetter", "Verfügare Buchstaben sind A - Z" & vbCrLf & _
                      "Werden zum Zählen von Punkten" & vbCrLf & _
                      "auf einer Section verwendet")
        ' Six section-number band entries follow, and their key texts split 000–999 into bands of
        ' 100, 200, 200, 200, 200 and 100 numbers with no gap or overlap. For example, a section
        ' number 350 lies in "300-499 = Y Sections" by that text. The key repeats the band text,
        ' so changing a band's wording means changing the key in all three branches.
        w.AddResource("000-099 = Auxilary Sections", "000-099 = Zusätzlicher Profilschnitt" & vbCrLf & _
                      "Nummer des Profilschnitts aus der CCP Zeichnung" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("100-299 = X Sections", "100-299 = Profilschnitt X-Achse" & vbCrLf & _
                      "Nummer des Profilschnitts aus der CCP Zeichnung" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("300-499 = Y Sections", "300-499 = Profilschnitt Y-Achse" & vbCrLf & _
                      "Nummer des Profilschnitts aus der CCP Zeichnung" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("500-699 = Z Sections", "500-699 = Profilschnitt Z-Achse" & vbCrLf & _
                      "Nummer des Profilschnitts aus der CCP Zeichnung" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("700-899 = Used for Features", "700-899 = Verwendet für Elemente" & vbCrLf & _
                      "und Profilschnitte die nicht im " & vbCrLf & _
                      "Fahrzeugnetz liegen")
        ' The last band, 900–999, has a single-line value in every branch, unlike the other bands.
        w.AddResource("900-999 = Used for Holes", "900-999 = Verwendet für Lochungen")

        ' Feature-type codes, 25 in all, each mapped to a readable description. Unlike most
        ' body-type keys, these codes are never their own display text, even in the "gb" branch.
        w.AddResource("PT", "Punkt im Raum oder Punkt in Ebene")
        w.AddResource("BPT", "Beschnittpunkt")
        w.AddResource("LN", "Linie")
        w.AddResource("CIR", "Kreis")
        w.AddResource("SLT", "Nut")
        w.AddResource("PLN", "Ebene")
        w.AddResource("CYL", "Zylinder")
        w.AddResource("SPH", "Kugel")
        w.AddResource("CON", "Kegel")
        w.AddResource("HEX", "Sechseck")
        w.AddResource("ELL", "Ellipse")
        w.AddResource("UDF", "Undefinierte allgemeine Lochung")
        w.AddResource("ANG", "Winkel")
        w.AddResource("DIST", "Distanz")
        ' Codes with the "-C" suffix are separate keys with their own text. Looking up "SLT-C"
        ' finds only that entry and never falls back to "SLT".
        w.AddResource("SLT-C", "Abhängiges Langloch")
        w.AddResource("CIR-C", "Abhängiger Kreis")
        w.AddResource("PLN-C", "Abhängige Ebene")
        w.AddResource("LN-C", "Abhängige Gerade")
        w.AddResource("PT-C", "Abhängiger Punkt")
        w.AddResource("SET", "Abhängige Elementgruppe")
        w.AddResource("SEC", "Benutzerdefinierte Ebene")
        ' These four keys are written as single words rather than codes, and their German values
        ' are ordinary descriptions.
        w.AddResource("SquareSlot", "Rechteckloch")
        w.AddResource("RoundSlot", "Langloch")
        w.AddResource("TrimmedEdge", "Kantenpunkt")
        w.AddResource("HemmedEdge", "Gebörtelter Kantenpunkt")

        ' Eleven measurement-check entries follow, and all share one layout: a title, a blank
        ' line, an allocation heading with two lines, a blank line, then an output heading with
        ' the same two lines. vbCrLf & vbCrLf yields the blank line. Traced for this entry, that
        ' gives 9 lines: title, empty, heading, "Presswerk:  T", "Produktion:  X", empty, heading,
        ' "Presswerk:  T", "Produktion:  X".
        w.AddResource("Fore/After Check", "Fore/After Überprüfung" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X")
        ' Same layout as the Fore/After entry, with Y as the second-line value in both blocks.
        w.AddResource("In/Out Check", "In/Out Überprüfung" & vbCrLf & vbCrLf & _
                                      "Zuordnung Toleranwert:" & vbCrLf & _
                                      "Presswerk:  T" & vbCrLf & _
                                      "Produktion:  Y" & vbCrLf & vbCrLf & _
                                      "Ausgabe KMG:" & vbCrLf & _
                                      "Presswerk:  T" & vbCrLf & _
                                      "Produktion:  Y")
        ' Same layout, with Z as the second-line value.
        w.AddResource("Hi/Low Check", "Hi/Low Überprüfung" & vbCrLf & vbCrLf & _
                                      "Zuordnung Toleranwert:" & vbCrLf & _
                                      "Presswerk:  T" & vbCrLf & _
                                      "Produktion:  Z" & vbCrLf & vbCrLf & _
                                      "Ausgabe KMG:" & vbCrLf & _
                                      "Presswerk:  T" & vbCrLf & _
                                      "Produktion:  Z")
        ' The three plan-view entries use a comma-separated pair of axes matching the pair in the
        ' key's parentheses. For example, "(X/Y)" becomes "X,Y" in both blocks, while the first
        ' line keeps T.
        w.AddResource("Plan View (X/Y)", "Ansicht (X/Y)" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X,Y" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X,Y")
        w.AddResource("Plan View (Y/Z)", "Ansicht (Y/Z)" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  Y,Z" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  Y,Z")
        w.AddResource("Plan View (X/Z)", "Ansicht (X/Z)" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X,Z" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X,Z")
        ' Lists all three axes as "X,Y,Z", mirroring "(X/Y/Z)" in the key.
        w.AddResource("Every View (X/Y/Z)", "Alle Ansichten (X/Y/Z)" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X,Y,Z" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  X,Y,Z")
        ' Here the second line carries T as well, so both lines of each block read T.
        w.AddResource("Vector Deviation", "Vektorabweichung" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  T" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  T")
        ' The hole-diameter entry puts D on the second line. The width and length slot entries
        ' below use W and L in the same position.
        w.AddResource("Diameter of a hole", "Durchmesser eines Kreises" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  D" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  D")
        w.AddResource("Width of a Slot", "Breite einer Nut" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  W" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  W")
        ' The key text must be kept exactly as written, because the "gb" and "cz" branches add the
        ' same key and any lookup has to match it.
        w.AddResource("Length of as Slot", "Länge einer Nut" & vbCrLf & vbCrLf & _
                       "Zuordnung Toleranwert:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  L" & vbCrLf & vbCrLf & _
                       "Ausgabe KMG:" & vbCrLf & _
                       "Presswerk:  T" & vbCrLf & _
                       "Produktion:  L")

      ' English branch. It adds the same 61 keys in the same order as "de", and for most entries
      ' the value repeats the key or starts with it.
      Case "gb"
        ' Identity mappings. Each value equals its key, so the English resource returns the same
        ' text a caller already holds as the key.
        w.AddResource("All Body Types", "All Body Types")
        w.AddResource("5 Door Saloon", "5 Door Saloon")
        w.AddResource("3 Door Saloon", "3 Door Saloon")
        w.AddResource("2 Door Coupe", "2 Door Coupe")
        w.AddResource("4 Door Saloon", "4 Door Saloon")
        w.AddResource("4 Door Coupe", "4 Door Coupe")
        w.AddResource("2 Door Convertible", "2 Door Convertible")
        w.AddResource("4 Door Estade", "4 Door Estade")
        w.AddResource("Pickup", "Pickup")
        w.AddResource("SAV", "SAV")
        w.AddResource("All Saloons", "All Saloons")
        w.AddResource("LMV", "LMV")
        w.AddResource("2 Door Van", "2 Door Van")
        w.AddResource("All Estades", "All Estades")
        w.AddResource("Right", "Right")
        w.AddResource("Left", "Left")
        w.AddResource("Centerline", "Centerline")
        w.AddResource("Unique Feature", "Unique Feature")
        ' Four lines joined by vbCrLf. A consumer showing this value gets all four lines in one
        ' tooltip string.
        w.AddResource("FeatureSequenceLetter", "Letters availabe A-Z" & vbCrLf & _
                      "Letter is used as a counter for points on a section" & vbCrLf & _
                      "All points on a section should be coordinated" & vbCrLf & _
                      "Gap, Flushness and Seal Gap Letters need to be coordinated")
        ' Values start with the key text and then add the two lines that describe the section
        ' source. The spaces and parentheses are stored verbatim.
        w.AddResource("000-099 = Auxilary Sections", "000-099 = Auxilary Sections" & vbCrLf & _
                      "Number of the section used from the CCP drawing" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("100-299 = X Sections", "100-299 = X Sections" & vbCrLf & _
                      "Number of the section used from the CCP drawing" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("300-499 = Y Sections", "300-499 = Y Sections" & vbCrLf & _
                      "Number of the section used from the CCP drawing" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        w.AddResource("500-699 = Z Sections", "500-699 = Z Sections" & vbCrLf & _
                      "Number of the section used from the CCP drawing" & vbCrLf & _
                      "(Coordinated Cut Plane)")
        ' A two-line value. The 700–899 entries differ in wording and line breaks between
        ' branches, so line count is not fixed across languages for the same key.
        w.AddResource("700-899 = Used for Features", "700-899 = Used for Features" & vbCrLf & _
                      "and uncoordinated sections")
        w.AddResource("900-999 = Used for Holes", "900-999 = Used for Holes")

        ' The codes keep the same order as in the German branch, which makes the branches easier
        ' to compare line by line. Only the keys' exact text, not their order, matters for lookup.
        w.AddResource("PT", "Point in 3d-Space or Point on surface")
        w.AddResource("BPT", "Edge point")
        w.AddResource("LN", "Line")
        w.AddResource("CIR", "Circle")
        w.AddResource("SLT", "Slot")
        w.AddResource("PLN", "Plane")
        w.AddResource("CYL", "Cylinder")
        w.AddResource("SPH", "Sphere")
        w.AddResource("CON", "Cone")
        w.AddResource("HEX", "Hexagon")
        w.AddResource("ELL", "Ellipse")
        w.AddResource("UDF", "Undefined (generic) hole")
        w.AddResource("ANG", "Angle")
        w.AddResource("DIST", "Distance")
        w.AddResource("SLT-C", "Constructed Slot")
        w.AddResource("CIR-C", "Constructed Circle")
        w.AddResource("PLN-C", "Constructed Plane")
        w.AddResource("LN-C", "Constructed Line")
        w.AddResource("PT-C", "Constructed Point")
        w.AddResource("SET", "Constructed Set")
        w.AddResource("SEC", "Userdefined Plane")
        w.AddResource("SquareSlot", "Square Slot")
        w.AddResource("RoundSlot", "Round Slot")
        w.AddResource("TrimmedEdge", "Trimmed Edge")
        w.AddResource("HemmedEdge", "Hemmed Edge")

        ' Same nine-line layout as the German check entries. The leading spaces before "Stamping:"
        ' are part of the stored string and appear as typed wherever the text is shown.
        w.AddResource("Fore/After Check", "Fore/After Check" & vbCrLf & vbCrLf & _
                                      "Tolerance value allocation:" & vbCrLf & _
                                      "   Stamping:  T" & vbCrLf & _
                                      "BodyConst:  X" & vbCrLf & vbCrLf & _
                                      "Measuring gauge output:" & vbCrLf & _
                                      "   Stamping:  T" & vbCrLf & _
                                      "BodyConst:  X")
        w.AddResource("In/Out Check", "In/Out Check" & vbCrLf & vbCrLf & _
                                      "Tolerance value allocation:" & vbCrLf & _
                                      "   Stamping:  T" & vbCrLf & _
                                      "BodyConst:  Y" & vbCrLf & vbCrLf & _
                                      "Measuring gauge output:" & vbCrLf & _
                                      "   Stamping:  T" & vbCrLf & _
                                      "BodyConst:  Y")
        w.AddResource("Hi/Low Check", "Hi/Low Check" & vbCrLf & vbCrLf & _
                                      "Tolerance value allocation:" & vbCrLf & _
                                      "   Stamping:  T" & vbCrLf & _
                                      "BodyConst:  Z" & vbCrLf & vbCrLf & _
                                      "Measuring gauge output:" & vbCrLf & _
                                      "   Stamping:  T" & vbCrLf & _
                                      "BodyConst:  Z")
        ' Axis pairs follow the key as in the German branch: "(X/Y)" gives "X,Y" on the second
        ' line of both the allocation and output blocks.
        w.AddResource("Plan View (X/Y)", "Plan View (X/Y)" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  X,Y" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  X,Y")
        w.AddResource("Plan View (Y/Z)", "Plan View (Y/Z)" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  Y,Z" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  Y,Z")
        w.AddResource("Plan View (X/Z)", "Plan View (X/Z)" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  X,Z" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  X,Z")
        w.AddResource("Every View (X/Y/Z)", "Every View (X/Y/Z)" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  X,Y,Z" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  X,Y,Z")
        ' Vector deviation uses T on both lines of each block, matching the German entry.
        w.AddResource("Vector Deviation", "Vector Deviation" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  T" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  T")
        w.AddResource("Diameter of a hole", "Diameter of a hole" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  D" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  D")
        w.AddResource("Width of a Slot", "Width of a Slot" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  W" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  W")
        ' The final English entry puts L on the second line. After it, control leaves the Select
        ' Case without checking any other language.
        w.AddResource("Length of as Slot", "Length of as Slot" & vbCrLf & vbCrLf & _
                      "Tolerance value allocation:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  L" & vbCrLf & vbCrLf & _
                      "Measuring gauge output:" & vbCrLf & _
                      "   Stamping:  T" & vbCrLf & _
                      "BodyConst:  L")

      ' Czech branch. It keeps the same 61 keys as "de" and "gb", with the same English key texts,
      ' so only the values change.
      Case "cz"
        ' Body-type entries in the same fourteen-key order. "Pickup", "SAV" and "LMV" keep their
        ' key text as value.
        w.AddResource("All Body Types", "Vsechny typy")
        w.AddResource("5 Door Saloon", "5 dveřová limuzína")
        w.AddResource("3 Door Saloon", "3 dveřová limuzína")
        w.AddResource("2 Door Coupe", "2 dveřové kupé")
        w.AddResource("4 Door Saloon", "4 dveřová limuzína")
        w.AddResource("4 Door Coupe", "4 dveřové kupé")
        w.AddResource("2 Door Convertible", "2 dveřový kabriolet")
        w.AddResource("4 Door Estade", "4 dveřové kombi")
        w.AddResource("Pickup", "Pickup")
        w.AddResource("SAV", "SAV")
        w.AddResource("All Saloons", "Všechny limuzíny")
        w.AddResource("LMV", "LMV")
        w.AddResource("2 Door Van", "2 dveřová dodávka")
        w.AddResource("All Estades", "Všechny kombi")
        w.AddResource("Right", "Pravý")
        w.AddResource("Left", "Levý")
        w.AddResource("Centerline", "Středová čára")
        w.AddResource("Unique Feature", "Jedinečný prvek")
        ' Four lines joined by vbCrLf, matching the line count of the English value for this key.
        w.AddResource("FeatureSequenceLetter", "Dostupné znaky A-Z" & vbCrLf & _
                      "Znak se používá jako čítač pro body na sekci" & vbCrLf & _
                      "Všechny body v sekci by měly být koordinovány" & vbCrLf & _
                      "Znaky Gap, Flushness and Seal Gap by měly být koordinovány")
        ' The band entries follow the same three-line pattern as the English ones, with a
        ' localized header line and description.
        w.AddResource("000-099 = Auxilary Sections", "000-099 = Pomocné sekce" & vbCrLf & _
                      "Číslo části použité z výkresu CCP" & vbCrLf & _
                      "(Koordinovaná řezná rovina)")
        w.AddResource("100-299 = X Sections", "100-299 = X Sekce" & vbCrLf & _
                      "Číslo části použité z výkresu CCP" & vbCrLf & _
                      "(Koordinovaná řezná rovina)")
        w.AddResource("300-499 = Y Sections", "300-499 = Y Sekce" & vbCrLf & _
                      "Číslo části použité z výkresu CCP" & vbCrLf & _
                      "(Koordinovaná řezná rovina)")
        w.AddResource("500-699 = Z Sections", "500-699 = Z Sekce" & vbCrLf & _
                      "Číslo části použité z výkresu CCP" & vbCrLf & _
                      "(Koordinovaná řezná rovina)")
        ' The 700–899 value is two lines, like the English entry, while the German one has three.
        w.AddResource("700-899 = Used for Features", "700-899 = Používá se pro prvky" & vbCrLf & _
                      "a nekoordinované úseky")
        w.AddResource("900-999 = Used for Holes", "900-999 = Používá se pro otvory")

        ' Feature-type descriptions. Every code from "PT" through "HemmedEdge" appears again, so
        ' the Czech resource answers each code the other branches define.
        w.AddResource("PT", "Bod v 3D prostoru, nebo na povrchu")
        w.AddResource("BPT", "Hranový bod")
        w.AddResource("LN", "Přímka")
        w.AddResource("CIR", "Kružnice")
        w.AddResource("SLT", "Drážka")
        w.AddResource("PLN", "Rovina")
        w.AddResource("CYL", "Válec")
        w.AddResource("SPH", "Koule")
        w.AddResource("CON", "Kužel")
        w.AddResource("HEX", "Hexagon")
        w.AddResource("ELL", "Elipsa")
        w.AddResource("UDF", "Nedefinovaný (generický) otvor")
        w.AddResource("ANG", "Úhel")
        w.AddResource("DIST", "Vzdálenost")
        w.AddResource("SLT-C", "Zkonstruovaná drážka")
        w.AddResource("CIR-C", "Zkonstruovaná kružnice")
        w.AddResource("PLN-C", "Zkonstruovaná rovina")
        w.AddResource("LN-C", "Zkonstruovaná přímka")
        w.AddResource("PT-C", "Zkonstruovaný bod")
        w.AddResource("SET", "Zkonstruovaná sada")
        w.AddResource("SEC", "Uživatelem definovaná rovina")
        w.AddResource("SquareSlot", "Hranatá drážka")
        w.AddResource("RoundSlot", "Oválná drážka")
        w.AddResource("TrimmedEdge", "Trimovaná hrana")
        w.AddResource("HemmedEdge", "Lemovaná hrana")

        ' The check entries keep the nine-line layout, with "Lisování:  T" on the first line of
        ' each block and the axis or size letter on the second.
        w.AddResource("Fore/After Check", "Před/po kontrole" & vbCrLf & vbCrLf & _
                                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                                      "   Lisování:  T" & vbCrLf & _
                                      "Výroba:  X" & vbCrLf & vbCrLf & _
                                      "Výstup SMS:" & vbCrLf & _
                                      "   Lisování:  T" & vbCrLf & _
                                      "Výroba:  X")
        ' The value's title line stays in English while the headings below it are Czech. Each line
        ' is stored exactly as concatenated.
        w.AddResource("In/Out Check", "In/Out Check" & vbCrLf & vbCrLf & _
                                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                                      "   Lisování:  T" & vbCrLf & _
                                      "Výroba:  Y" & vbCrLf & vbCrLf & _
                                      "Výstup SMS:" & vbCrLf & _
                                      "   Lisování:  T" & vbCrLf & _
                                      "Výroba:  Y")
        w.AddResource("Hi/Low Check", "Hi/Low Check" & vbCrLf & vbCrLf & _
                                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                                      "   Lisování:  T" & vbCrLf & _
                                      "Výroba:  Z" & vbCrLf & vbCrLf & _
                                      "Výstup SMS:" & vbCrLf & _
                                      "   Lisování:  T" & vbCrLf & _
                                      "Výroba:  Z")
        ' The plan-view entries repeat the axis mapping: the pair in the key's parentheses becomes
        ' a comma-separated pair on the second line of both blocks.
        w.AddResource("Plan View (X/Y)", "Plan View (X/Y)" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  X,Y" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  X,Y")
        w.AddResource("Plan View (Y/Z)", "Plan View (Y/Z)" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  Y,Z" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  Y,Z")
        w.AddResource("Plan View (X/Z)", "Plan View (X/Z)" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  X,Z" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  X,Z")
        ' Lists all three axes, like the matching entries in the other two branches.
        w.AddResource("Every View (X/Y/Z)", "Každý pohled (X/Y/Z)" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  X,Y,Z" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  X,Y,Z")
        w.AddResource("Vector Deviation", "Odchylka vektoru" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  T" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  T")
        w.AddResource("Diameter of a hole", "Průměr otvoru" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  D" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  D")
        w.AddResource("Width of a Slot", "Šířka drážky" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  W" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  W")
        ' The last entry of the last branch. After it, End Select ends the method with 61
        ' resources added for any of the three codes, and none for any other code.
        w.AddResource("Length of as Slot", "Délka drážky" & vbCrLf & vbCrLf & _
                      "Přidělení hodnoty tolerance:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  L" & vbCrLf & vbCrLf & _
                      "Výstup SMS:" & vbCrLf & _
                      "   Lisování:  T" & vbCrLf & _
                      "Výroba:  L")

    End Select

  End Sub

#End Region

#End Region

End Class
End Namespace
