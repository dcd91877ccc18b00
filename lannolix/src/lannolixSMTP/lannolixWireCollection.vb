' Holds recipients and attachments for a mail message: Recipient pairs an address with a display
' name, and Recipients and Attachments each keep their items in a private ArrayList that callers
' can count, add to, remove from and walk with For Each. Each private enumerator walks that same
' live list by index, starting before the first item, so Current is valid only after MoveNext has
' returned True.
Option Strict On

Namespace lannolixSMTP
Public Class Recipient
    Private mvarEMail As String = ""
    Private mvarName As String = ""

    Public Sub New(ByVal EMailAddress As String, ByVal RecipientName As String)
        mvarEMail = EMailAddress
        mvarName = RecipientName
    End Sub

    Public Property EMailAddress() As String
        Get
            Return mvarEMail
        End Get
        Set(ByVal value As String)
            mvarEMail = value
        End Set
    End Property

    Public Property RecipientName() As String
        Get
            Return mvarName
        End Get
        Set(ByVal value As String)
            mvarName = value
        End Set
    End Property
End Class

Public Class Recipients
    Implements IEnumerable

    ''' <summary>
    ''' The list is untyped, but AddRecipient accepts only Recipient, so every stored item is one.
    ''' </summary>
    Private mvarRecipients As New ArrayList

    Public Sub New()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarRecipients.Count
        End Get
    End Property

    Public Sub AddRecipient(ByVal Recip As Recipient)
        mvarRecipients.Add(Recip)
    End Sub

    Public Sub RemoveRecipient(ByVal Recip As Recipient)
        ' Recipient does not override Equals, so this removes the first entry that is the same
        ' instance; it does nothing if that instance is absent.
        mvarRecipients.Remove(Recip)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' The enumerator gets a reference to this same ArrayList, so changes made during a For
        ' Each show up in the ongoing walk.
        Return New RecipientEnumerator(mvarRecipients)
    End Function

    Private Class RecipientEnumerator
        Implements IEnumerator

        Private mvarRecipients As System.Collections.ArrayList
        ''' <summary>
        ''' Starting at -1 makes the first MoveNext land on index 0.
        ''' </summary>
        Dim mvarPosition As Integer = -1

        Public Sub New(ByVal Recip As System.Collections.ArrayList)
            mvarRecipients = Recip
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                ' Read before the first MoveNext or after it returns False, the index is out of
                ' range and the ArrayList throws.
                Return mvarRecipients(mvarPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            mvarPosition += 1
            ' With two items, successive calls move to 0 and 1 and return True, then move to 2 and
            ' return False.
            If (mvarPosition < mvarRecipients.Count) Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Overloads Sub Reset() Implements System.Collections.IEnumerator.Reset
            mvarPosition = -1
        End Sub
    End Class
End Class

Public Class Attachments
    Implements IEnumerable

    Private mvarAttachments As New ArrayList

    Public Sub New()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarAttachments.Count
        End Get
    End Property

    Public Sub AddAttachment(ByVal Attach As String)
        mvarAttachments.Add(Attach)
    End Sub

    Public Sub RemovemAttachment(ByVal Attach As String)
        ' Strings compare by value, so the first equal string is removed; there is no effect if
        ' none matches.
        mvarAttachments.Remove(Attach)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New AttachmentEnumerator(mvarAttachments)
    End Function

    Private Class AttachmentEnumerator
        Implements IEnumerator
        Private mvarAttachments As System.Collections.ArrayList
        Dim mvarPosition As Integer = -1

        Public Sub New(ByVal Attach As System.Collections.ArrayList)
            mvarAttachments = Attach
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return mvarAttachments(mvarPosition)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            mvarPosition += 1
            ' An empty list makes the first call return False, so For Each runs zero times.
            If (mvarPosition < mvarAttachments.Count) Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Overloads Sub Reset() Implements System.Collections.IEnumerator.Reset
            mvarPosition = -1
        End Sub
    End Class
End Class
End Namespace
