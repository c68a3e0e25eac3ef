' Supplies the top-level data for a list view: an observable collection of ItemViewModel entries,
' a sample text property and a loaded flag. The constructor creates the empty collection, and
' LoadData then fills it with fixed entries and sets IsDataLoaded last, so a caller can check that
' flag before loading again. Only SampleProperty raises PropertyChanged; additions to Items are
' reported through the collection's own change events instead.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class MainViewModel
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Initial value returned by SampleProperty until a different string is assigned.
    ''' </summary>
    Private _sampleProperty As String = "Sample Runtime Property Value"

    Public Sub New()
        ' Created here so LoadData can call Add straight away; without it Items would be Nothing
        ' and the first Add would throw.
        Me.Items = New ObservableCollection(Of ItemViewModel)()

    End Sub

    #Region "Properties"

    #Region "Items"
    'ObservableCollection for items
    Private _items As ObservableCollection(Of ItemViewModel)
    ''' <summary>
    ''' The setter swaps the collection without raising PropertyChanged, so a view bound to Items
    ''' hears only about adds and removes within the current instance, not about a replacement
    ''' instance.
    ''' </summary>
    Public Property Items As ObservableCollection(Of ItemViewModel)
        Get
            Return _items
        End Get
        Set(value As ObservableCollection(Of ItemViewModel))
            _items = value
        End Set
    End Property
    #End Region

    #Region "Property: SampleProperty"
    Public Property SampleProperty As [String]
        Get
            Return _sampleProperty
        End Get
        Set(value As [String])
            ' Returning early on an equal string skips a redundant notification, so assigning the
            ' initial sample text again raises nothing. Equals is called on the incoming value, so
            ' it must not be Nothing.
            If value.Equals(_sampleProperty) Then
                Return
            End If

            _sampleProperty = value
            NotifyPropertyChanged("SampleProperty")

        End Set
    End Property
#End Region

#Region "Property: IsDataLoaded"
    Private _isDataLoaded As Boolean
    ''' <summary>
    ''' Plain flag that raises no PropertyChanged; LoadData sets it to True once all entries are
    ''' added, and nothing in this class sets it back.
    ''' </summary>
    Public Property IsDataLoaded As Boolean
        Get
            Return _isDataLoaded
        End Get
        Set(value As Boolean)
            _isDataLoaded = value
        End Set
    End Property
    #End Region

    #End Region

    #Region "InsertData"
    ''' <summary>
    ''' Appends sixteen entries in a fixed order without clearing Items first, so a second call
    ''' leaves thirty-two. Each Add raises the collection's CollectionChanged, so a bound list grows
    ''' one entry at a time.
    ''' </summary>
    Public Sub LoadData()
        ' The With initializer runs each ItemViewModel setter before the object is added; no
        ' handler is attached yet, so those PropertyChanged events reach no one.
        Me.Items.Add(New ItemViewModel() With {
                .LineOne = "Runtime One: Hello, ViewModelBase World",
                     .LineTwo = "Runtime Two: Hello, ViewModelBase World",
                          .LineThree = "Runtime Three: Hello, ViewModelBase World"
                                          })
        Me.Items.Add(New ItemViewModel() With {
                            .LineOne = "Jeux10xbet1: Hello, ViewModelBase World",
                                 .LineTwo = "Jeux10xbet2: Hello, ViewModelBase World",
                                      .LineThree = "Jeux10xbet3: Hello, ViewModelBase World"
                                                                       })
        Me.Items.Add(New ItemViewModel() With {
                            .LineOne = "paris10xbet1: Hello, ViewModelBase World",
                                 .LineTwo = "paris10xbet2: Hello, ViewModelBase World",
                                      .LineThree = "paris10xbet3: Hello, ViewModelBase World"
                                                                       })
        Me.Items.Add(New ItemViewModel() With {
                            .LineOne = "loto1: Hello, ViewModelBase World",
                                 .LineTwo = "loto2: Hello, ViewModelBase World",
                                      .LineThree = "loto3: Hello, ViewModelBase World"
                                                                       })
        Me.Items.Add(New ItemViewModel() With {
                              .LineOne = "EVDJ: Hello, ViewModelBase World",
                                   .LineTwo = "TseMa: Hello, ViewModelBase World",
                                        .LineThree = "Maryla Rodowicz: Hello, ViewModelBase World"
                                                                         })
        Me.Items.Add(New ItemViewModel() With {
                                      .LineOne = "Toddler 1: Hello, ViewModelBase World",
                                           .LineTwo = "Toddler2: Hello, ViewModelBase World",
                                                .LineThree = "Toddler 3 : Hello, ViewModelBase World"
                                                                                 })
        Me.Items.Add(New ItemViewModel() With {
                                  .LineOne = "Tue3 1: Hello, ViewModelBase World",
                                       .LineTwo = "Tue3 2: Hello, ViewModelBase World",
                                            .LineThree = "Tue 33: Hello, ViewModelBase World"
                                                                             })
        Me.Items.Add(New ItemViewModel() With {
                                .LineOne = "London 1: Hello, ViewModelBase World",
                                     .LineTwo = "London 2: Hello, ViewModelBase World",
                                          .LineThree = "London 3: Hello, ViewModelBase World"
                                                                           })
        ' Same three texts as the previous entry, but a separate object, so the collection holds
        ' two rows that look identical.
        Me.Items.Add(New ItemViewModel() With {
                                .LineOne = "London 1: Hello, ViewModelBase World",
                                     .LineTwo = "London 2: Hello, ViewModelBase World",
                                          .LineThree = "London 3: Hello, ViewModelBase World"
                                                                           })
        Me.Items.Add(New ItemViewModel() With {
                                       .LineOne = "Merrak 1: Hello, ViewModelBase World",
                                            .LineTwo = "Merrak 2 : Hello, ViewModelBase World",
                                                 .LineThree = "Merrak 3: Hello, ViewModelBase World"
                                                                                  })
        Me.Items.Add(New ItemViewModel() With {
                                .LineOne = "Parism 1: Hello, ViewModelBase World",
                                     .LineTwo = "london 2: Hello, ViewModelBase World",
                                          .LineThree = "Merak : Hello, ViewModelBase World"
                                                                           })
        Me.Items.Add(New ItemViewModel() With {
                            .LineOne = "John 1: Hello, ViewModelBase World",
                                 .LineTwo = "Lo Tolman 2: Hello, ViewModelBase World",
                                      .LineThree = "Johan 3: Hello, ViewModelBase World"
                                                                       })
        Me.Items.Add(New ItemViewModel() With {
                            .LineOne = "Elton John 1: Hello, ViewModelBase World",
                                 .LineTwo = "Elton 2: Hello, ViewModelBase World",
                                      .LineThree = "Johnson by elton: Hello, ViewModelBase World"
                                                                       })
        Me.Items.Add(New ItemViewModel() With {
                              .LineOne = "Emplus 1: Hello, ViewModelBase World",
                                   .LineTwo = "ElECT 2: Hello, ViewModelBase World",
                                        .LineThree = "Emplus 3: Hello, ViewModelBase World"
                                                                         })
        Me.Items.Add(New ItemViewModel() With {
                               .LineOne = "Dows 1: Hello, ViewModelBase World",
                                    .LineTwo = "Ford 2: Hello, ViewModelBase World",
                                         .LineThree = "40537: Hello, ViewModelBase World"
                                                                          })
        Me.Items.Add(New ItemViewModel() With {
                              .LineOne = "Gider 1: Hello, ViewModelBase World",
                                   .LineTwo = "Gidel 2: Hello, ViewModelBase World",
                                        .LineThree = "Gidel 3: Hello, ViewModelBase World"
                                                                         })



        ' Set after the last Add, so the flag turns True only once every entry is in place.
        Me.IsDataLoaded = True
    End Sub
    #End Region



#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the name passed in; the only caller here, SampleProperty's
    ''' setter, passes the literal "SampleProperty", which has to match the property name exactly
    ''' for bindings to update.
    ''' </summary>
    Private Sub NotifyPropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region
End Class
