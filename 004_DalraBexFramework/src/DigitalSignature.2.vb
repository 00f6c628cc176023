' Keeps the pickup and delivery signature images of an order as an accessorial item. Each image is
' held as PNG-encoded bytes, which serialize with the object, and a new Image is decoded on every
' read. When an image property is read and its bytes are missing, SignaturesRequested is raised so
' a listener can load them, typically through the byte properties, before decoding. The Base64 and
' raw byte properties expose the stored bytes without triggering that request.
Imports System.IO
Imports System.Drawing

<Serializable()>
Public Class DigitalSignature
    Inherits AccessorialItem

    ''' <summary>
    ''' Starts True. Nothing in this class changes it afterward.
    ''' </summary>
    Sub New()
        SignaturesSuccessfullyLoaded = True
    End Sub

    Enum Location
        None = 0
        OnPickUp
        OnDelivery
        OnPickUpAndDelivery
    End Enum

    ''' <summary>
    ''' Listeners are not carried through serialization, so after deserialization a missing image
    ''' simply reads as Nothing.
    ''' </summary>
    <NonSerialized()> Public Event SignaturesRequested(ByRef sender As DigitalSignature)
    Public Property SignaturesSuccessfullyLoaded As Boolean

#Region " Private Members "

    Private _PickupImageBytes() As Byte
    Private _DeliveryImageBytes() As Byte
    Private _LocationToCollect As Location

#End Region

#Region " Public Properties "

    Public Property PickupImage() As Image
        Get
            ' Stays Nothing if the bytes are still missing after the request. Each such read
            ' raises the request again.
            Dim im As Image = Nothing

            'Retreive the signature image if it needs to be loaded
            If _PickupImageBytes Is Nothing Then RaiseEvent SignaturesRequested(Me)

            'Convert bytes back to an image
            If _PickupImageBytes IsNot Nothing Then
                Using ms As New IO.MemoryStream(_PickupImageBytes)
                    im = Image.FromStream(ms)
                End Using
            End If

            Return im
        End Get
        Set(ByVal value As Image)
            ' Assigning Nothing clears the stored bytes, so the next read raises
            ' SignaturesRequested again.
            If value Is Nothing Then
                _PickupImageBytes = Nothing
            Else
                'Convert image to byte array
                Using ms As New IO.MemoryStream
                    ' Re-encodes as PNG whatever the source image's format.
                    value.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    _PickupImageBytes = ms.ToArray()
                End Using

            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty string, when no pickup bytes are held, and never raises the
    ''' load request.
    ''' </summary>
    Public ReadOnly Property PickupImageBase64() As String
        Get
            If _PickupImageBytes Is Nothing Then Return Nothing
            Return Convert.ToBase64String(_PickupImageBytes)
        End Get
    End Property

    Public Property DeliveryImage() As Image
        Get
            Dim im As Image = Nothing

            'Retreive the signature image if it needs to be loaded
            If _DeliveryImageBytes Is Nothing Then RaiseEvent SignaturesRequested(Me)

            'Convert bytes back to an image
            If _DeliveryImageBytes IsNot Nothing Then
                Using ms As New IO.MemoryStream(_DeliveryImageBytes)
                    im = Image.FromStream(ms)
                End Using
            End If

            Return im
        End Get
        Set(ByVal Value As Image)
            ' Same conversion as the pickup setter: Nothing clears the bytes, anything else is
            ' stored as PNG.
            If value Is Nothing Then
                _DeliveryImageBytes = Nothing
            Else

                'Convert image to byte array
                Using ms As New IO.MemoryStream
                    value.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    _DeliveryImageBytes = ms.ToArray()
                End Using
            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when no delivery bytes are held and does not request loading.
    ''' </summary>
    Public ReadOnly Property DeliveryImageBase64() As String
        Get
            If _DeliveryImageBytes Is Nothing Then Return Nothing
            Return Convert.ToBase64String(_DeliveryImageBytes)
        End Get
    End Property

    Public Property LocationToCollect() As Location
        Get
            Return Me._LocationToCollect
        End Get
        Set(ByVal Value As Location)
            Me._LocationToCollect = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores and returns the array itself with no check that it decodes as an image, so changing
    ''' the returned array changes the signature.
    ''' </summary>
    Public Property PickupImageBytes() As Byte()
        Get
            Return _PickupImageBytes
        End Get
        Set(ByVal value As Byte())
            _PickupImageBytes = value
        End Set
    End Property

    Public Property DeliveryImageBytes() As Byte()
        Get
            Return _DeliveryImageBytes
        End Get
        Set(ByVal value As Byte())
            _DeliveryImageBytes = value
        End Set
    End Property

#End Region

End Class
