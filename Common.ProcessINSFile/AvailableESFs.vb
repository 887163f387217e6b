' Keeps catalogues of two-letter feature IDs, each entry carrying a feature type and separate
' available and marked flags for tactile and optical use. AvailableESFs.InitNew fills a plain list
' with a fixed set of 34 entries. AvailableESFsOptical.InitNew works on a list that may have been
' read from a file: it finds each of its 35 IDs through FindByMP, adds only the missing ones and
' sets their availability flags. Both lists are saved and loaded as XML with XmlSerializer.
' VerifyIfAvailableAsOpticalESF reads a loaded optical list through a CSV feature's parent and
' returns the IsMarkedOptical flag of one entry. Errors are shown in a message box rather than
' passed to the caller.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Windows

''' <summary>
''' One catalogue entry. AvailableESFs sets only IsMarked and the type; AvailableESFsOptical sets
''' the type and both availability flags. The marked tactile and optical flags are not set anywhere
''' in this file, so their values come from a loaded file or from other code.
''' </summary>
<Serializable()> _
Public Class AvailableESF
   ''' <summary>
   ''' Matched against the IDs in FindByMP with a case-sensitive String.Equals, so "aa" does not
   ''' find "AA".
   ''' </summary>
   Protected _ID As String
   Protected _IsMarked As Boolean
   ''' <summary>
   ''' InitNew of the optical list sets both availability flags to True but never writes the marked
   ''' flags, so marks read from a file survive re-initialisation.
   ''' </summary>
   Protected _IsAvailableTactile As Boolean
   Protected _IsMarkedTactile As Boolean
   Protected _IsAvailableOptical As Boolean
   Protected _IsMarkedOptical As Boolean
   ''' <summary>
   ''' Stays NONE for entries built with the parameterless constructor and not given a type
   ''' afterwards, such as items of an XML file that has no type element.
   ''' </summary>
   Protected _FeatureTyp As ENUM_AVAILABLE_ESFTYPE = ENUM_AVAILABLE_ESFTYPE.NONE


   ''' <summary>
   ''' Gives the runtime type name followed by " ID = " and the ID, for example "... ID = AA".
   ''' </summary>
   Public Overrides Function ToString() As String
      Return String.Format("{0} ID = {1}", Me.GetType(), ID)
   End Function

   ''' <summary>
   ''' XmlSerializer needs a public parameterless constructor to rebuild entries from XML before it
   ''' sets their properties.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Used by AvailableESFs.InitNew; all four tactile and optical flags keep their default False.
   ''' </summary>
   Public Sub New(ByVal _IDParam As String, ByVal _IsMarkedParam As Boolean, ByVal _FeatureTypParam As ENUM_AVAILABLE_ESFTYPE)
      _ID = _IDParam
      _IsMarked = _IsMarkedParam
      _FeatureTyp = _FeatureTypParam
   End Sub

   ''' <summary>
   ''' Used by AvailableESFsOptical.InitNew, which sets the availability flags right after adding
   ''' the entry; IsMarked stays False.
   ''' </summary>
   Public Sub New(ByVal _IDParam As String, ByVal _FeatureTypParam As ENUM_AVAILABLE_ESFTYPE)
      _ID = _IDParam
      _FeatureTyp = _FeatureTypParam
   End Sub

   ''' <summary>
   ''' XmlSerializer writes and reads these public read/write properties, not the protected fields
   ''' behind them. A field without such a property is lost on a save and load.
   ''' </summary>
   Public Property ID() As String
      Get
         Return _ID
      End Get
      Set(ByVal Value As String)
         _ID = Value
      End Set
   End Property

   Public Property IsMarked() As Boolean
      Get
         Return _IsMarked
      End Get
      Set(ByVal Value As Boolean)
         _IsMarked = Value
      End Set
   End Property

   Public Property IsAvailableTactile() As Boolean
      Get
         Return _IsAvailableTactile
      End Get
      Set(ByVal Value As Boolean)
         _IsAvailableTactile = Value
      End Set
   End Property

   Public Property IsMarkedTactile() As Boolean
      Get
         Return _IsMarkedTactile
      End Get
      Set(ByVal Value As Boolean)
         _IsMarkedTactile = Value
      End Set
   End Property

   Public Property IsAvailableOptical() As Boolean
      Get
         Return _IsAvailableOptical
      End Get
      Set(ByVal Value As Boolean)
         _IsAvailableOptical = Value
      End Set
   End Property

   Public Property IsMarkedOptical() As Boolean
      Get
         Return _IsMarkedOptical
      End Get
      Set(ByVal Value As Boolean)
         _IsMarkedOptical = Value
      End Set
   End Property

   Public Property FeatureTyp() As ENUM_AVAILABLE_ESFTYPE
      Get
         Return _FeatureTyp
      End Get
      Set(ByVal Value As ENUM_AVAILABLE_ESFTYPE)
         _FeatureTyp = Value
      End Set
   End Property

End Class

''' <summary>
''' Because the class derives from Collection(Of AvailableESF), XmlSerializer writes only its items,
''' and on load it adds each item to a list made by the parameterless constructor.
''' </summary>
<Serializable()> _
Public Class AvailableESFs
   Inherits ObjectModel.Collection(Of AvailableESF)

   ''' <summary>
   ''' Must stay empty. On load, the deserializer adds the file's items to this instance, so filling
   ''' it here would double every entry.
   ''' </summary>
   Public Sub New()
   End Sub

   ''' <summary>
   ''' Appends a fixed catalogue without checking for existing IDs. Calling it on a list that
   ''' already holds entries adds a second copy of each, so it is only called on a new empty list.
   ''' </summary>
   Public Sub InitNew()
      Try
         ' The list keeps this order: points first, then contour points, holes and standard parts.
         Add(New AvailableESF("AA", False, ENUM_AVAILABLE_ESFTYPE.POINT))
         Add(New AvailableESF("AC", False, ENUM_AVAILABLE_ESFTYPE.POINT))
         Add(New AvailableESF("BA", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
         Add(New AvailableESF("BF", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
         Add(New AvailableESF("BH", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
         Add(New AvailableESF("BK", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
         Add(New AvailableESF("BM", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
         Add(New AvailableESF("BN", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
         Add(New AvailableESF("BP", False, ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))

         Add(New AvailableESF("CA", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("CB", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("CD", False, ENUM_AVAILABLE_ESFTYPE.HOLE))

         Add(New AvailableESF("DG", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("DH", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("DI", False, ENUM_AVAILABLE_ESFTYPE.HOLE))

         Add(New AvailableESF("EG", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("EH", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("EI", False, ENUM_AVAILABLE_ESFTYPE.HOLE))

         Add(New AvailableESF("GA", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("GB", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("GD", False, ENUM_AVAILABLE_ESFTYPE.HOLE))

         Add(New AvailableESF("HA", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("HB", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("HD", False, ENUM_AVAILABLE_ESFTYPE.HOLE))

         Add(New AvailableESF("IG", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("IH", False, ENUM_AVAILABLE_ESFTYPE.HOLE))
         Add(New AvailableESF("II", False, ENUM_AVAILABLE_ESFTYPE.HOLE))

         Add(New AvailableESF("LA", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
         Add(New AvailableESF("LB", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
         Add(New AvailableESF("LC", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))

         Add(New AvailableESF("LD", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
         Add(New AvailableESF("LE", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
         Add(New AvailableESF("LF", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))

         Add(New AvailableESF("LG", False, ENUM_AVAILABLE_ESFTYPE.STANDARDPART))

      Catch ex As Exception
         ' An exception here leaves in the list whatever entries were added before it.
         MessageBox.Show(ex.Message, "AvailableESFs - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
   End Sub

   ''' <summary>
   ''' Writes the whole list to the given path, replacing any existing file.
   ''' </summary>
   Public Sub XMLSerialize(ByVal Dateiname As String)
      Dim FILE As StreamWriter = Nothing
      Try
         Dim x As New System.Xml.Serialization.XmlSerializer(GetType(AvailableESFs))

         Dim inf As New System.IO.FileInfo(Dateiname)
         ' StreamWriter would overwrite the file anyway. Deleting first means that a failure
         ' during Serialize leaves no earlier copy behind, only what was written before the error.
         If inf.Exists Then
            inf.Delete()
         End If

         FILE = New StreamWriter(Dateiname)
         x.Serialize(FILE, Me)

      Catch ex As Exception
         MessageBox.Show(ex.Message, "AvailableESFs  - XMLSerialize()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

      Finally
         ' FILE is still Nothing if opening the stream failed, so it is checked before it is
         ' flushed and closed.
         If FILE IsNot Nothing Then
            FILE.Flush()
            FILE.Close()
         End If
      End Try
   End Sub

   ''' <summary>
   ''' Returns the list stored in the file as read, without InitNew, so IDs missing from an older
   ''' file stay missing. If the file does not exist, it returns a freshly initialised catalogue.
   ''' </summary>
   Public Shared Function XmlDeserialize(ByVal Dateiname As String) As AvailableESFs
      Dim ReadedAvailableESFs As AvailableESFs = Nothing
      Dim xs As System.Xml.Serialization.XmlSerializer = Nothing
      Dim FILE As StreamReader = Nothing
      Try
         xs = New System.Xml.Serialization.XmlSerializer(GetType(AvailableESFs))
         Dim inf As New System.IO.FileInfo(Dateiname)

         If inf.Exists Then
            FILE = New StreamReader(Dateiname)
            ' If Deserialize throws, the assignment does not happen and ReadedAvailableESFs stays
            ' Nothing. The catch then shows the error and the function returns Nothing, so callers
            ' must handle Nothing for an unreadable file.
            ReadedAvailableESFs = CType(xs.Deserialize(FILE), AvailableESFs)
            If ReadedAvailableESFs IsNot Nothing Then
               ' Returning inside Try still runs Finally, so the reader is closed on this path
               ' too.
               Return ReadedAvailableESFs
            End If
         End If

         ' Reached when the file is absent or deserialises to Nothing.
         ReadedAvailableESFs = New AvailableESFs
         ReadedAvailableESFs.InitNew()

      Catch ex As Exception
         MessageBox.Show(ex.Message, "AvailableESFs  - XmlDeserialize()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Finally
         xs = Nothing
         If FILE IsNot Nothing Then
            FILE.Close()
         End If
      End Try
      Return ReadedAvailableESFs
   End Function

End Class

''' <summary>
''' Derives from the same collection base, so XmlSerializer writes only its items. The AA property
''' below is not saved and is restored by InitNew after each load.
''' </summary>
<Serializable()> _
Public Class AvailableESFsOptical
   Inherits ObjectModel.Collection(Of AvailableESF)

   ''' <summary>
   ''' Points at the entry with ID "AA" inside the list. It is Nothing after a load or after the
   ''' parameterless constructor until InitNew runs.
   ''' </summary>
   Protected _AA As AvailableESF

   ''' <summary>
   ''' Must stay empty for the same reason as in AvailableESFs: the deserializer adds the file's
   ''' items to this instance.
   ''' </summary>
   Public Sub New()
   End Sub

   Public Property AA() As AvailableESF
      Get
         Return _AA
      End Get
      Set(ByVal Value As AvailableESF)
         _AA = Value
      End Set
   End Property

   ''' <summary>
   ''' Each block looks up an ID, appends a new entry of the given type only when the lookup returns
   ''' Nothing, then sets both availability flags to True. Running it again on the same list adds
   ''' nothing. The type and the marked flags of entries that already exist are left unchanged.
   ''' Example: a file holding only AA with IsMarkedOptical True gives back AA still marked, plus 34
   ''' new unmarked entries.
   ''' </summary>
   Public Sub InitNew()
      Try
         AA = FindByMP("AA")
         If AA Is Nothing Then
            Add(New AvailableESF("AA", ENUM_AVAILABLE_ESFTYPE.POINT))
            ' Add appends at the end, so Item(Count - 1) is the entry just created.
            AA = Item(Count - 1)
         End If
         AA.IsAvailableTactile = True
         AA.IsAvailableOptical = True

         Dim tmpESF As AvailableESF
         tmpESF = FindByMP("AC")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("AC", ENUM_AVAILABLE_ESFTYPE.POINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BA")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("BA", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         ' BD appears only in this optical catalogue, not in AvailableESFs.InitNew.
         tmpESF = FindByMP("BD")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("BD", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BF")
         If FindByMP("BF") Is Nothing Then
            Add(New AvailableESF("BF", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BH")
         If FindByMP("BH") Is Nothing Then
            Add(New AvailableESF("BH", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BK")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("BK", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BM")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("BM", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BN")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("BN", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("BP")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("BP", ENUM_AVAILABLE_ESFTYPE.CONTOURPOINT))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("CA")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("CA", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("CB")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("CB", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("CD")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("CD", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("DG")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("DG", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("DH")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("DH", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("DI")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("DI", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("EG")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("EG", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("EH")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("EH", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("EI")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("EI", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("GA")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("GA", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("GB")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("GB", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("GD")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("GD", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("HA")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("HA", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("HB")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("HB", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("HD")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("HD", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("IG")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("IG", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("IH")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("IH", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("II")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("II", ENUM_AVAILABLE_ESFTYPE.HOLE))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LA")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LA", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LB")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LB", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LC")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LC", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LD")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LD", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LE")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LE", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LF")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LF", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

         tmpESF = FindByMP("LG")
         If tmpESF Is Nothing Then
            Add(New AvailableESF("LG", ENUM_AVAILABLE_ESFTYPE.STANDARDPART))
            tmpESF = Item(Count - 1)
         End If
         tmpESF.IsAvailableTactile = True
         tmpESF.IsAvailableOptical = True

      Catch ex As Exception
         ' An exception stops the sequence, so the IDs after the failing one are neither added nor
         ' flagged.
         MessageBox.Show(ex.Message, "AvailableESFsOptical - Sub New()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
   End Sub

   ''' <summary>
   ''' Returns the single entry whose ID equals sMP after the prefix is removed, or Nothing.
   ''' </summary>
   Public Function FindByMP(ByVal sMP As String) As AvailableESF
      Dim retObj As AvailableESF = Nothing
      Try
         ' Without this check, StartsWith would throw on Nothing.
         If sMP Is Nothing Then
            Return Nothing
         End If
         ' Strategy names carry a prefix. Replace removes every occurrence of it, so "TELRILIN_AA"
         ' becomes "AA".
         If sMP.StartsWith("TELRILIN_") = True Then
            sMP = sMP.Replace("TELRILIN_", "")
         End If
         ' SingleOrDefault gives Nothing when no entry matches and throws when two or more share
         ' the ID. The catch then shows the error and Nothing is returned, so InitNew would append
         ' yet another entry with that ID.
         retObj = (From x As AvailableESF In Me Where String.Equals(x.ID, sMP) = True).SingleOrDefault
      Catch ex As Exception
         MessageBox.Show(ex.Message, "AvailableESFs - FindByMP()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return retObj
   End Function

   ''' <summary>
   ''' Relies on the CSV feature's parent already holding a loaded optical list. The result is False
   ''' unless the host application's major version is at least 14, the strategy name is one of the
   ''' two handled below, the entry exists and its IsMarkedOptical is True. Example: "TELRILIN_CA"
   ''' with CA marked optical gives True.
   ''' </summary>
   Public Shared Function VerifyIfAvailableAsOpticalESF(ByVal CSVFeature As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeature, ByVal _Command As PCDLRN.Command) As Boolean
      Dim RetVal As Boolean = False
      Try
         Dim ParentFeatures As Common.ProcessINSFile.ProcessINSFile.ClsCSVFeatures = CSVFeature.Parent
         Dim Application As PCDLRN.Application = _Command.Application
         Dim MPOptical As AvailableESF = Nothing
         Dim bVersionFoundOK As Boolean = False
         ' Below version 14, bVersionFoundOK stays False and the function returns False without
         ' any message.
         If Application.MajorVersion >= 14 Then
            bVersionFoundOK = True
            Dim MSName As String = CSVFeature.GetMessStrategyName()
            ' Only these two strategy names are mapped to IDs. Any other name shows a message,
            ' leaves MPOptical as Nothing and so returns False.
            Select Case MSName
               Case "TELRILIN_AA"
                  MPOptical = ParentFeatures.AvailableESFsOptical.FindByMP("AA")
               Case "TELRILIN_CA"
                  MPOptical = ParentFeatures.AvailableESFsOptical.FindByMP("CA")
               Case Else
                  MessageBox.Show("Not yet supported: " & MSName, "", MessageBoxButton.OK, MessageBoxImage.Information)
            End Select
         End If
         If bVersionFoundOK = True Then
            If MPOptical IsNot Nothing Then
               RetVal = MPOptical.IsMarkedOptical
            End If
         End If
      Catch ex As Exception
         MessageBox.Show(ex.Message, "", MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End Try
      Return RetVal
   End Function


   ''' <summary>
   ''' Only the items are written, not the AA property. The existing file is deleted first, so a
   ''' failure partway leaves no earlier copy.
   ''' </summary>
   Public Sub XMLSerialize(ByVal Dateiname As String)
      Dim FILE As StreamWriter = Nothing
      Try
         Dim x As New System.Xml.Serialization.XmlSerializer(GetType(AvailableESFsOptical))

         Dim inf As New System.IO.FileInfo(Dateiname)
         If inf.Exists Then
            inf.Delete()
         End If

         FILE = New StreamWriter(Dateiname)
         x.Serialize(FILE, Me)

      Catch ex As Exception
         MessageBox.Show(ex.Message, "AvailableESFsOptical  - XMLSerialize()", MessageBoxButton.OK, MessageBoxImage.Exclamation)

      Finally
         If FILE IsNot Nothing Then
            FILE.Flush()
            FILE.Close()
         End If
      End Try
   End Sub

   ''' <summary>
   ''' Unlike the AvailableESFs version, this always runs InitNew, on a loaded list as well as on a
   ''' new one. A successful call therefore returns all 35 IDs with the availability flags set and
   ''' the marks from the file kept.
   ''' </summary>
   Public Shared Function XmlDeserialize(ByVal Dateiname As String) As AvailableESFsOptical
      Dim ReadedAvailableESFsOptical As AvailableESFsOptical = Nothing
      Dim xs As System.Xml.Serialization.XmlSerializer = Nothing
      Dim FILE As StreamReader = Nothing
      ' Created outside Try, so an invalid path throws here straight to the caller instead of
      ' being shown in a message box.
      Dim inf As FileInfo = New FileInfo(Dateiname)
      Try
         xs = New System.Xml.Serialization.XmlSerializer(GetType(AvailableESFsOptical))

         If inf.Exists Then
            FILE = New StreamReader(Dateiname)
            ReadedAvailableESFsOptical = CType(xs.Deserialize(FILE), AvailableESFsOptical)
         End If
         If ReadedAvailableESFsOptical Is Nothing Then
            ReadedAvailableESFsOptical = New AvailableESFsOptical
         End If
         ' Also sets the AA property, which is not stored in the file.
         ReadedAvailableESFsOptical.InitNew()
      Catch ex As Exception
         ' When reading fails, the assignment has not happened and Nothing is returned. The file
         ' is deleted so that the next load starts from a fresh catalogue.
         MessageBox.Show(ex.Message, "AvailableESFsOptical  - XmlDeserialize()", MessageBoxButton.OK, MessageBoxImage.Exclamation)
         ' The reader must be closed before Delete, because the open stream holds the file.
         ' Closing it again in Finally is harmless.
         If FILE IsNot Nothing Then
            FILE.Close()
         End If
         If inf.Exists = True Then
            inf.Delete()
         End If
      Finally
         xs = Nothing
         If FILE IsNot Nothing Then
            FILE.Close()
         End If
      End Try
      Return ReadedAvailableESFsOptical
   End Function

End Class
