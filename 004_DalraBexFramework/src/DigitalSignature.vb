' Stores pickup and delivery signature images as PNG byte arrays and exposes them as Image
' objects, base64 strings or raw bytes. Reading either Image while its bytes are missing raises
' SignaturesRequested, so a handler can fill them, for example through the byte-array properties.
' Writing an Image re-encodes it to PNG. The base64 and byte properties never raise the event, so
' they return Nothing until the bytes are loaded.
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Digital Signature
''' </summary>
<Serializable()> _
Public Class DigitalSignature
    Inherits AccessorialItem

    ''' <summary>
    ''' Pickup, Delivery and PickupAndDelivery are aliases with the same values 1, 2 and 3 as the On
    ''' names. Converting a value back to a name may therefore give either spelling.
    ''' </summary>
    Public Enum Location
        None
        OnPickUp
        OnDelivery
        OnPickUpAndDelivery
        Pickup = OnPickUp
        Delivery = OnDelivery
        PickupAndDelivery = OnPickUpAndDelivery
    End Enum

    <NonSerialized()> _
    Public Event SignaturesRequested(ByRef sender As DigitalSignature)

    Public Property SignaturesSuccessfullyLoaded As Boolean = True

    Private _PickupImageBytes() As Byte
    Public Property PickupImage() As Image
        Get
            Dim signatureImage As Image
            If _PickupImageBytes Is Nothing Then
                ' One event serves both images, so a handler may fill both arrays. If it fills
                ' neither, the getter returns Nothing and the next read raises the event again.
                RaiseEvent SignaturesRequested(Me)
            End If
            If _PickupImageBytes IsNot Nothing Then
                ' The stream stays open for the image's life, as FromStream requires.
                Try
                    ' Bytes that do not decode as an image are swallowed, so the property returns
                    ' Nothing instead of throwing. Each read builds a new Image over a new stream.
                    signatureImage = FromStream(New IO.MemoryStream(_PickupImageBytes))
                Catch
                End Try
            End If
            Return signatureImage
        End Get
        Set(value As Image)
            If value Is Nothing Then
                _PickupImageBytes = Nothing
                Exit Property
            End If
            Using srm As New IO.MemoryStream
                ' Saving as PNG means the stored bytes are PNG, whatever format the assigned image
                ' had.
                value.Save(srm, ImageFormat.Png)
                _PickupImageBytes = srm.ToArray
            End Using
        End Set
    End Property

    Public ReadOnly Property PickupImageBase64() As String
        Get
            ' Does not raise SignaturesRequested, so this stays Nothing until the bytes have been
            ' loaded or set.
            Return If(_PickupImageBytes Is Nothing, Nothing, Convert.ToBase64String(_PickupImageBytes))
        End Get
    End Property

    Private _DeliveryImageBytes() As Byte
    Public Property DeliveryImage() As Image
        Get
            Dim signatureImage As Image
            If _DeliveryImageBytes Is Nothing Then
                RaiseEvent SignaturesRequested(Me)
            End If
            If _DeliveryImageBytes IsNot Nothing Then
                ' The stream stays open for the image's life, as FromStream requires.
                Try
                    signatureImage = FromStream(New IO.MemoryStream(_DeliveryImageBytes))
                Catch
                End Try
            End If
            Return signatureImage
        End Get
        Set(value As Image)
            If value Is Nothing Then
                _DeliveryImageBytes = Nothing
                Exit Property
            End If
            Using srm As New IO.MemoryStream
                value.Save(srm, ImageFormat.Png)
                _DeliveryImageBytes = srm.ToArray
            End Using
        End Set
    End Property

    Public ReadOnly Property DeliveryImageBase64() As String
        Get
            Return If(_DeliveryImageBytes Is Nothing, Nothing, Convert.ToBase64String(_DeliveryImageBytes))
        End Get
    End Property

    Private _LocationToCollect As Location
    Public Property LocationToCollect() As Location
        Get
            Return _LocationToCollect
        End Get
        Set(ByVal value As Location)
            _LocationToCollect = value
        End Set
    End Property

    Public Property PickupImageBytes() As Byte()
        Get
            Return _PickupImageBytes
        End Get
        Set(ByVal value As Byte())
            ' Stores the array as given without decoding it. Invalid data shows up only as Nothing
            ' from PickupImage.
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

End Class
