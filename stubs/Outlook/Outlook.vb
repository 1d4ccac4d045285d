' Stand-in für Microsoft Outlook (Objektmodell Microsoft.Office.Interop.Outlook), das es hier
' nicht gibt. Nur die Typen und Glieder, die SolsaLin aufruft. Es hält ein Postfach mit dem
' Ordner Kontakte, weiteren Ordnern, Kontakten und Verteilerlisten wirklich fest: in einer
' XML-Datei (Umgebungsvariable OUTLOOK_STANDIN, sonst outlook-stand-in.xml im Temp-Ordner),
' gelesen beim Erzeugen von ApplicationClass, geschrieben bei jedem Save und Delete.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderContacts = 10
    End Enum

    Public Enum OlItemType
        olContactItem = 2
        olDistributionListItem = 7
    End Enum

    Public Enum OlUserPropertyType
        olNumber = 3
    End Enum

    Public Class Application
        Protected _Session As [NameSpace]

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return _Session
            End Get
        End Property

        ''' <summary>
        ''' Type is ignored and any string gives the session, whereas Outlook supports only the name
        ''' space type "MAPI".
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return _Session
        End Function
    End Class

    Public Class ApplicationClass
        Inherits Application

        Public Sub New()
            _Session = New [NameSpace](Postfach.Laden())
        End Sub
    End Class

    Public Class [NameSpace]
        Private _Postfach As Postfach

        Friend Sub New(ByVal postfach As Postfach)
            _Postfach = postfach
            postfach.Session = Me
        End Sub

        ''' <summary>
        ''' FolderType is ignored and the Kontakte folder always comes back, whereas Outlook returns
        ''' the default folder of the requested type, such as the inbox.
        ''' </summary>
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return _Postfach.Kontakte
        End Function

        Public Function CreateRecipient(ByVal RecipientName As String) As Recipient
            Return New Recipient(RecipientName, _Postfach)
        End Function
    End Class

    ''' <summary>
    ''' Das Postfach: Wurzelordner, darin Kontakte; die Datei, in der es liegt.
    ''' </summary>
    Friend Class Postfach
        Friend Wurzel As MAPIFolder
        Friend Session As [NameSpace]
        Private _Datei As String

        Friend Shared Function Laden() As Postfach
            Dim p As New Postfach
            p._Datei = Environment.GetEnvironmentVariable("OUTLOOK_STANDIN")
            If String.IsNullOrEmpty(p._Datei) Then p._Datei = IO.Path.Combine(IO.Path.GetTempPath, "outlook-stand-in.xml")
            If IO.File.Exists(p._Datei) Then
                p.Wurzel = OrdnerLesen(p, Nothing, XDocument.Load(p._Datei).Root.Element("Ordner"))
            Else
                p.Wurzel = New MAPIFolder(p, Nothing, "Postfach")
                p.Wurzel.Unterordner.Add(New MAPIFolder(p, p.Wurzel, "Kontakte"))
            End If
            Return p
        End Function

        Friend ReadOnly Property Kontakte As MAPIFolder
            Get
                Return Wurzel.Unterordner.Find(Function(o) o.Name = "Kontakte")
            End Get
        End Property

        Friend Function AlleKontakte() As IEnumerable(Of ContactItem)
            Dim liste As New List(Of ContactItem)
            Dim offen As New Stack(Of MAPIFolder)
            offen.Push(Wurzel)
            While offen.Count > 0
                Dim o As MAPIFolder = offen.Pop()
                liste.AddRange(o.Elemente.OfType(Of ContactItem))
                For Each u As MAPIFolder In o.Unterordner
                    offen.Push(u)
                Next
            End While
            Return liste
        End Function

        Private Shared Function OrdnerLesen(ByVal p As Postfach, ByVal parent As MAPIFolder, ByVal x As XElement) As MAPIFolder
            Dim o As New MAPIFolder(p, parent, x.@Name)
            o.ShowAsOutlookAB = (x.@ShowAsOutlookAB = "True")
            For Each e As XElement In x.Elements
                Select Case e.Name.LocalName
                    Case "Ordner"
                        o.Unterordner.Add(OrdnerLesen(p, o, e))
                    Case "Kontakt"
                        Dim k As New ContactItem(o)
                        For Each a As XAttribute In e.Attributes
                            k.Felder(a.Name.LocalName) = a.Value
                        Next
                        For Each u As XElement In e.Elements("Eigenschaft")
                            Dim typ As OlUserPropertyType = CType(CInt(u.@Typ), OlUserPropertyType)
                            Dim eigenschaft As UserProperty = k.UserProperties.Add(u.@Name, typ)
                            If u.@Wert IsNot Nothing Then eigenschaft.Value = If(typ = OlUserPropertyType.olNumber, CObj(Double.Parse(u.@Wert, Globalization.CultureInfo.InvariantCulture)), u.@Wert)
                        Next
                        o.Elemente.Add(k)
                    Case "Verteiler"
                        Dim v As New DistListItem(o)
                        v.DLName = e.@DLName
                        v.Categories = e.@Categories
                        For Each m As XElement In e.Elements("Mitglied")
                            v.Mitglieder.Add(m.@Name)
                        Next
                        o.Elemente.Add(v)
                End Select
            Next
            Return o
        End Function

        Private Shared Function OrdnerSchreiben(ByVal o As MAPIFolder) As XElement
            Dim x As New XElement("Ordner", New XAttribute("Name", o.Name), New XAttribute("ShowAsOutlookAB", o.ShowAsOutlookAB))
            For Each el As Object In o.Elemente
                If TypeOf el Is ContactItem Then
                    Dim k As ContactItem = CType(el, ContactItem)
                    Dim xk As New XElement("Kontakt")
                    For Each f As KeyValuePair(Of String, String) In k.Felder
                        xk.SetAttributeValue(f.Key, f.Value)
                    Next
                    For Each u As UserProperty In k.UserProperties.Liste
                        xk.Add(New XElement("Eigenschaft", New XAttribute("Name", u.Name), New XAttribute("Typ", CInt(u.Type)),
                                            If(u.Value Is Nothing, Nothing, New XAttribute("Wert", Convert.ToString(u.Value, Globalization.CultureInfo.InvariantCulture)))))
                    Next
                    x.Add(xk)
                Else
                    Dim v As DistListItem = CType(el, DistListItem)
                    x.Add(New XElement("Verteiler", New XAttribute("DLName", v.DLName), New XAttribute("Categories", v.Categories),
                                       From m In v.Mitglieder Select New XElement("Mitglied", New XAttribute("Name", m))))
                End If
            Next
            For Each u As MAPIFolder In o.Unterordner
                x.Add(OrdnerSchreiben(u))
            Next
            Return x
        End Function

        Friend Sub Speichern()
            Dim doc As New XDocument(New XComment(" Stand-in für Outlook: Ordner, Kontakte und Verteilerlisten, wie SolsaLin sie geschrieben hat "),
                                     New XElement("Postfach", OrdnerSchreiben(Wurzel)))
            doc.Save(_Datei)
        End Sub
    End Class

    Public Class MAPIFolder
        Friend Postfach As Postfach
        Friend Elemente As New List(Of Object)
        Friend Unterordner As New List(Of MAPIFolder)
        Private _Parent As MAPIFolder
        Public Property Name As String
        Public Property ShowAsOutlookAB As Boolean

        Friend Sub New(ByVal postfach As Postfach, ByVal parent As MAPIFolder, ByVal name As String)
            Me.Postfach = postfach
            _Parent = parent
            Me.Name = name
        End Sub

        Public ReadOnly Property Parent As MAPIFolder
            Get
                Return _Parent
            End Get
        End Property

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return Postfach.Session
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Return New Folders(Me)
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                Return New Items(Me, Elemente)
            End Get
        End Property
    End Class

    Public Class Folders
        Private _Ordner As MAPIFolder

        Friend Sub New(ByVal ordner As MAPIFolder)
            _Ordner = ordner
        End Sub

        ''' <summary>
        ''' Type is ignored, so every new folder is a plain stub folder, while in Outlook it sets
        ''' the kind of items the new folder holds and defaults to the parent folder's kind.
        ''' </summary>
        Public Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
            If _Ordner.Unterordner.Exists(Function(o) o.Name = Name) Then
                Throw New InvalidOperationException("Ein Ordner mit dem Namen '" & Name & "' existiert bereits.")
            End If
            Dim neu As New MAPIFolder(_Ordner.Postfach, _Ordner, Name)
            _Ordner.Unterordner.Add(neu)
            _Ordner.Postfach.Speichern()
            Return neu
        End Function

        ''' <summary>
        ''' Only names are looked up here, while Outlook's Folders.Item also takes a one-based
        ''' index.
        ''' </summary>
        Public Function Item(ByVal Name As String) As MAPIFolder
            Dim o As MAPIFolder = _Ordner.Unterordner.Find(Function(u) u.Name = Name)
            If o Is Nothing Then Throw New InvalidOperationException("Ordner '" & Name & "' nicht gefunden.")
            Return o
        End Function
    End Class

    Public Class Items
        Implements IEnumerable

        Private _Ordner As MAPIFolder
        Private _Liste As List(Of Object)

        Friend Sub New(ByVal ordner As MAPIFolder, ByVal liste As List(Of Object))
            _Ordner = ordner
            _Liste = liste
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Liste.Count
            End Get
        End Property

        ' neue Elemente kommen erst mit Save in den Ordner
        Public Function Add(ByVal Type As OlItemType) As Object
            ' Any type other than olDistributionListItem yields a ContactItem here, while Outlook
            ' creates an item of the requested type, such as a mail or task item.
            If Type = OlItemType.olDistributionListItem Then Return New DistListItem(_Ordner)
            Return New ContactItem(_Ordner)
        End Function

        Public Function Item(ByVal Name As String) As Object
            For Each el As OutlookItem In _Liste
                If el.Betreff = Name Then Return el
            Next
            Throw New InvalidOperationException("Element '" & Name & "' nicht gefunden.")
        End Function

        ''' <summary>
        ''' Only terms of the form [Name] = value joined by AND are understood, and they are
        ''' compared for equality. Outlook's Restrict also accepts OR, NOT, the comparisons &lt;,
        ''' &gt;, &lt;=, &gt;= and &lt;&gt;, and DASL queries, all of which raise ArgumentException
        ''' here.
        ''' </summary>
        Public Function Restrict(ByVal Filter As String) As Items
            Dim bedingungen As List(Of String()) = Zerlegen(Filter)
            Return New Items(_Ordner, _Liste.FindAll(Function(el) Passt(CType(el, OutlookItem), bedingungen)))
        End Function

        ''' <summary>
        ''' Find reads filters in the same limited way and returns the first match, or Nothing when
        ''' none matches, as Outlook does.
        ''' </summary>
        Public Function Find(ByVal Filter As String) As Object
            Dim bedingungen As List(Of String()) = Zerlegen(Filter)
            Return _Liste.Find(Function(el) Passt(CType(el, OutlookItem), bedingungen))
        End Function

        ' Schleifen laufen über eine Kopie, so darf Delete in der Schleife stehen
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' In Outlook, deleting items inside a For Each over Items skips elements, so a loop
            ' that works here may miss items there.
            Return _Liste.ToArray().GetEnumerator()
        End Function

        ' Filter aus Termen "[Name] = 'Wert'" oder "[Name]=Wert", verbunden mit AND
        Private Shared Function Zerlegen(ByVal Filter As String) As List(Of String())
            Dim liste As New List(Of String())
            For Each term As String In Text.RegularExpressions.Regex.Split(Filter, "\s+AND\s+", Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(term, "^\s*\[([^\]]+)\]\s*=\s*(?:'([^']*)'|(\S+))\s*$")
                If Not m.Success Then Throw New ArgumentException("Filter nicht verstanden: " & Filter)
                liste.Add({m.Groups(1).Value, If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value)})
            Next
            Return liste
        End Function

        Private Shared Function Passt(ByVal el As OutlookItem, ByVal bedingungen As List(Of String())) As Boolean
            For Each b As String() In bedingungen
                If b(0) = "Kategorien" Then
                    If Not el.Categories.Split(";"c).Any(Function(k) String.Equals(k.Trim, b(1), StringComparison.OrdinalIgnoreCase)) Then Return False
                Else
                    Dim k As ContactItem = TryCast(el, ContactItem)
                    Dim u As UserProperty = If(k Is Nothing, Nothing, k.UserProperties(b(0)))
                    If u Is Nothing OrElse u.Value Is Nothing Then Return False
                    Dim wert As String = Convert.ToString(u.Value, Globalization.CultureInfo.InvariantCulture)
                    Dim z1, z2 As Double
                    If Double.TryParse(wert, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, z1) AndAlso
                       Double.TryParse(b(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, z2) Then
                        If z1 <> z2 Then Return False
                    ElseIf Not String.Equals(wert, b(1), StringComparison.OrdinalIgnoreCase) Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Function
    End Class

    Public MustInherit Class OutlookItem
        Friend Ordner As MAPIFolder
        Public MustOverride Property Categories As String
        Friend MustOverride ReadOnly Property Betreff As String

        Public Sub Save()
            If Not Ordner.Elemente.Contains(Me) Then Ordner.Elemente.Add(Me)
            Ordner.Postfach.Speichern()
        End Sub

        Public Sub Delete()
            Ordner.Elemente.Remove(Me)
            Ordner.Postfach.Speichern()
        End Sub
    End Class

    Public Class ContactItem
        Inherits OutlookItem

        Friend Felder As New Dictionary(Of String, String)
        Public ReadOnly UserProperties As New UserProperties

        Friend Sub New(ByVal ordner As MAPIFolder)
            Me.Ordner = ordner
        End Sub

        Private Property Feld(ByVal name As String) As String
            Get
                Dim wert As String = Nothing
                Felder.TryGetValue(name, wert)
                Return If(wert, "")
            End Get
            Set(ByVal value As String)
                Felder(name) = value
            End Set
        End Property

        Public Property FirstName As String
            Get
                Return Feld("FirstName")
            End Get
            Set(ByVal value As String)
                Feld("FirstName") = value
            End Set
        End Property
        Public Property LastName As String
            Get
                Return Feld("LastName")
            End Get
            Set(ByVal value As String)
                Feld("LastName") = value
            End Set
        End Property
        Public Property HomeAddress As String
            Get
                Return Feld("HomeAddress")
            End Get
            Set(ByVal value As String)
                Feld("HomeAddress") = value
            End Set
        End Property
        Public Property HomeTelephoneNumber As String
            Get
                Return Feld("HomeTelephoneNumber")
            End Get
            Set(ByVal value As String)
                Feld("HomeTelephoneNumber") = value
            End Set
        End Property
        Public Property BusinessTelephoneNumber As String
            Get
                Return Feld("BusinessTelephoneNumber")
            End Get
            Set(ByVal value As String)
                Feld("BusinessTelephoneNumber") = value
            End Set
        End Property
        Public Property OtherTelephoneNumber As String
            Get
                Return Feld("OtherTelephoneNumber")
            End Get
            Set(ByVal value As String)
                Feld("OtherTelephoneNumber") = value
            End Set
        End Property
        Public Property MobileTelephoneNumber As String
            Get
                Return Feld("MobileTelephoneNumber")
            End Get
            Set(ByVal value As String)
                Feld("MobileTelephoneNumber") = value
            End Set
        End Property
        Public Property Email1Address As String
            Get
                Return Feld("Email1Address")
            End Get
            Set(ByVal value As String)
                Feld("Email1Address") = value
            End Set
        End Property
        Public Property BusinessHomePage As String
            Get
                Return Feld("BusinessHomePage")
            End Get
            Set(ByVal value As String)
                Feld("BusinessHomePage") = value
            End Set
        End Property
        Public Overrides Property Categories As String
            Get
                Return Feld("Categories")
            End Get
            Set(ByVal value As String)
                Feld("Categories") = value
            End Set
        End Property

        ''' <summary>
        ''' FullName is read-only here and is built only from the first and last name, while in
        ''' Outlook it can be set and also carries the middle name, title and suffix.
        ''' </summary>
        Public ReadOnly Property FullName As String
            Get
                Return Trim(FirstName & " " & LastName)
            End Get
        End Property

        Friend Overrides ReadOnly Property Betreff As String
            Get
                Return FullName
            End Get
        End Property
    End Class

    Public Class DistListItem
        Inherits OutlookItem

        Public Property DLName As String = ""
        Public Overrides Property Categories As String = ""
        Friend Mitglieder As New List(Of String)

        Friend Sub New(ByVal ordner As MAPIFolder)
            Me.Ordner = ordner
        End Sub

        Friend Overrides ReadOnly Property Betreff As String
            Get
                Return DLName
            End Get
        End Property

        ' nur aufgelöste Empfänger, jeder einmal
        Public Sub AddMember(ByVal Recipient As Recipient)
            If Not Recipient.Resolved Then Throw New InvalidOperationException("Empfänger '" & Recipient.Name & "' ist nicht aufgelöst.")
            If Not Mitglieder.Contains(Recipient.Name) Then Mitglieder.Add(Recipient.Name)
        End Sub
    End Class

    Public Class UserProperties
        Friend Liste As New List(Of UserProperty)

        Default Public ReadOnly Property Item(ByVal Name As String) As UserProperty
            Get
                Return Liste.Find(Function(u) u.Name = Name)
            End Get
        End Property

        ' gibt die vorhandene Eigenschaft, sonst eine neue
        Public Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Boolean = True, Optional ByVal DisplayFormat As Object = Nothing) As UserProperty
            Dim u As UserProperty = Item(Name)
            If u Is Nothing Then
                u = New UserProperty(Name, Type)
                Liste.Add(u)
            End If
            Return u
        End Function
    End Class

    Public Class UserProperty
        Public ReadOnly Name As String
        Public ReadOnly Type As OlUserPropertyType
        Private _Value As Object

        Friend Sub New(ByVal name As String, ByVal type As OlUserPropertyType)
            Me.Name = name
            Me.Type = type
        End Sub

        ' Zahlen werden als Zahl gehalten
        Public Property Value As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                _Value = If(Type = OlUserPropertyType.olNumber AndAlso value IsNot Nothing, CObj(CDbl(value)), value)
            End Set
        End Property
    End Class

    Public Class Recipient
        Public ReadOnly Name As String
        Public Resolved As Boolean
        Private _Postfach As Postfach

        Friend Sub New(ByVal name As String, ByVal postfach As Postfach)
            Me.Name = name
            _Postfach = postfach
        End Sub

        ' aufgelöst, wenn es einen Kontakt mit diesem Namen gibt
        Public Function Resolve() As Boolean
            ' Resolution here succeeds only when some contact anywhere in the mailbox has exactly
            ' this FullName, whereas Outlook resolves against its address books and also accepts
            ' e-mail addresses.
            Resolved = _Postfach.AlleKontakte().Any(Function(k) k.FullName = Name)
            Return Resolved
        End Function
    End Class

End Namespace
