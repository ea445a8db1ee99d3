Namespace NMSDVDNet.VBSamples.DynamicDataWriter
Public Class ValuePair
    ''' <summary>
    ''' Starts as an empty string, so ToString never returns Nothing for items made with the
    ''' parameterless constructor.
    ''' </summary>
    Private mstrKey As String = ""
    ''' <summary>
    ''' Value is kept as an Integer, so any Long passed to Value or to the constructor must fit the
    ''' Integer range.
    ''' </summary>
    Private mlngValue As Integer = 0
 
    ''' <summary>
    ''' This class is used to store a string and value pair is data structures. 
    ''' This is used to show an association between a string such as a textual name 
    ''' with a numeric value such as an ID number.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' This overloaded constructor allows the fast creation of the class
    ''' </summary>
    ''' <param name="strKey">The string key for the pair/association</param>
    ''' <param name="lngValue">The numeric value for the pair/association</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal strKey As String, ByVal lngValue As Long)
        MyBase.New()

        mstrKey = strKey
        ' The Long is narrowed to Integer here.
        mlngValue = lngValue
    End Sub

    ''' <summary>
    ''' Gets/Sets the key associated with the ValuePair.
    ''' </summary>
    ''' <value>A String</value>
    ''' <returns>The key as a string</returns>
    ''' <remarks></remarks>
    Public Property Key() As String
        Get
            Return mstrKey
        End Get
        Set(ByVal value As String)
            mstrKey = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the value associated with the ValuePair. The property is a long but is
    ''' backed by an integer as two longs would waste space.
    ''' </summary>
    ''' <value>The value as a Long data type. These are backed by integers</value>
    ''' <returns>As a Long data type but really an integer</returns>
    ''' <remarks></remarks>
    Public Property Value() As Long
        Get
            Return mlngValue
        End Get
        Set(ByVal value As Long)
            mlngValue = value
        End Set
    End Property

    ''' <summary>
    ''' Switches the ToString method to return the key associated by the ValuePair class.
    ''' This is needed if you with to display the key such as in a text based control like
    ''' combo boxes or lists.
    ''' </summary>
    ''' <returns>The key as a string</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' List and combo box controls show an item by its ToString text, so the key is what the
        ' user sees while Value stays hidden.
        Return mstrKey
    End Function
End Class
End Namespace
