' Stands in for the company's web-service host: one HttpListener on 127.0.0.1 that answers SOAP 1.1
' for the services of this project (one file each), over its own SQLite store.
'   CompanyServer.exe [--port N] [--data FOLDER] [--seed FILE.sql]
' The port defaults to the "Port" app setting, the store (CompanyServer.sqlite) to the program's
' folder; a seed file is run against the store once the services have made their tables.
Imports System.Configuration
Imports System.Data.SQLite
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

Namespace CompanyServer

    ''' <summary>
    ''' Base of every service. Each Public method that a subclass declares is a web method: its
    ''' SOAPAction is Namespace + "/" + name (no "/" is added when Namespace ends with one), its
    ''' parameters are read by name from the request body and its return value is written as
    ''' nameResult inside nameResponse, all with XmlSerializer. An exception becomes a SOAP Fault.
    ''' </summary>
    Public MustInherit Class SoapService

        Public MustOverride ReadOnly Property [Namespace] As String

        ''' <summary>
        ''' The store, shared by all services. Requests are answered one at a time.
        ''' </summary>
        Public Property Connection As SQLiteConnection

        ''' <summary>
        ''' Creates the tables that the service itself writes, when they are missing.
        ''' </summary>
        Public Overridable Sub CreateTables()
        End Sub

        ''' <summary>
        ''' A command whose values are bound in order to @p0, @p1, …
        ''' </summary>
        Protected Function Command(sql As String, ParamArray values() As Object) As SQLiteCommand
            Dim cmd As New SQLiteCommand(sql, Connection)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Protected Function Execute(sql As String, ParamArray values() As Object) As Integer
            Using cmd = Command(sql, values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Protected Function Scalar(sql As String, ParamArray values() As Object) As Object
            Using cmd = Command(sql, values)
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Protected Function Table(name As String, sql As String, ParamArray values() As Object) As DataTable
            Dim result As New DataTable(name)
            Using cmd = Command(sql, values), adapter As New SQLiteDataAdapter(cmd)
                ' The store keeps UTC; so marked, dates go out with their zone.
                adapter.FillSchema(result, SchemaType.Source)
                For Each column As DataColumn In result.Columns
                    If column.DataType Is GetType(Date) Then column.DateTimeMode = DataSetDateTime.Utc
                Next
                adapter.Fill(result)
            End Using
            Return result
        End Function

        ''' <summary>
        ''' IDs as one JSON array for "IN (SELECT value FROM json_each(@pN))"; the store keeps GUIDs
        ''' as lower-case text.
        ''' </summary>
        Protected Shared Function IdList(ids As IEnumerable(Of Guid)) As String
            Return "[" & String.Join(",", If(ids, {}).Select(Function(id) """" & id.ToString() & """")) & "]"
        End Function

    End Class

    Public Module Program

        Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"

        ''' <summary>
        ''' SOAPAction -> the service and method that answer it.
        ''' </summary>
        Private ReadOnly s_operations As New Dictionary(Of String, KeyValuePair(Of SoapService, MethodInfo))

        Public Function Main(args As String()) As Integer
            Dim port As Integer = CInt(ConfigurationManager.AppSettings("Port"))
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            Dim seed As String = Nothing
            For i As Integer = 0 To args.Length - 2
                Select Case args(i)
                    Case "--port" : port = CInt(args(i + 1))
                    Case "--data" : folder = args(i + 1)
                    Case "--seed" : seed = args(i + 1)
                End Select
            Next

            Dim connection As New SQLiteConnection(String.Format("Data Source={0};BinaryGUID=False;DateTimeKind=Utc", Path.Combine(folder, "CompanyServer.sqlite")))
            connection.Open()

            ' Every service class of this assembly is served; a new file needs no change here.
            For Each type As Type In GetType(Program).Assembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(SoapService)) AndAlso Not t.IsAbstract)
                Dim service As SoapService = DirectCast(Activator.CreateInstance(type), SoapService)
                service.Connection = connection
                service.CreateTables()
                For Each method As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    If method.IsSpecialName OrElse GetType(SoapService).GetMethod(method.Name) IsNot Nothing Then Continue For
                    s_operations.Add(service.Namespace.TrimEnd("/"c) & "/" & method.Name, New KeyValuePair(Of SoapService, MethodInfo)(service, method))
                Next
            Next

            If seed IsNot Nothing Then
                Using cmd As New SQLiteCommand(File.ReadAllText(seed), connection)
                    cmd.ExecuteNonQuery()
                End Using
            End If

            Using listener As New HttpListener()
                listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
                listener.Start()
                Console.WriteLine("Listening on http://127.0.0.1:{0}/", port)
                Do
                    Dim context As HttpListenerContext = listener.GetContext()
                    Try
                        Answer(context)
                    Catch ex As Exception
                        ' The caller went away before the answer was written.
                        Console.Error.WriteLine(ex.Message)
                    End Try
                Loop
            End Using
        End Function

        Private Sub Answer(context As HttpListenerContext)
            Dim action As String = If(context.Request.Headers("SOAPAction"), String.Empty).Trim(""""c)
            Dim operation As KeyValuePair(Of SoapService, MethodInfo)
            Dim body As Byte()

            context.Response.ContentType = "text/xml; charset=utf-8"
            If Not s_operations.TryGetValue(action, operation) Then
                context.Response.StatusCode = 500
                body = Fault("soap:Client", "Server did not recognize the value of HTTP Header SOAPAction: " & action & ".")
            Else
                Try
                    Dim request As New XmlDocument()
                    request.Load(context.Request.InputStream)
                    body = Invoke(operation.Key, operation.Value, request)
                Catch ex As Exception
                    If TypeOf ex Is TargetInvocationException Then ex = ex.InnerException
                    Console.Error.WriteLine("{0}: {1}", action, ex.Message)
                    context.Response.StatusCode = 500
                    body = Fault("soap:Server", ex.Message)
                End Try
            End If

            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        End Sub

        Private Function Invoke(service As SoapService, method As MethodInfo, request As XmlDocument) As Byte()
            Dim ns As String = service.Namespace
            Dim wrapper As XmlElement = request.DocumentElement(
                "Body", SoapNamespace)?(method.Name, ns)
            If wrapper Is Nothing Then Throw New ArgumentException("The request body holds no " & method.Name & " element.")

            ' A parameter absent from the request (as the client leaves out Nothing) gets its default.
            Dim values As Object() = method.GetParameters().Select(
                Function(p)
                    Dim element As XmlElement = wrapper(p.Name, ns)
                    If element Is Nothing Then Return If(p.ParameterType.IsValueType, Activator.CreateInstance(p.ParameterType), Nothing)
                    Return New XmlSerializer(p.ParameterType, New XmlRootAttribute(p.Name) With {.Namespace = ns}).Deserialize(New XmlNodeReader(element))
                End Function).ToArray()

            Dim result As Object = method.Invoke(service, values)

            Return Envelope(
                Sub(writer)
                    writer.WriteStartElement(method.Name & "Response", ns)
                    If result IsNot Nothing Then
                        Call New XmlSerializer(method.ReturnType, New XmlRootAttribute(method.Name & "Result") With {.Namespace = ns}).Serialize(writer, result)
                    End If
                    writer.WriteEndElement()
                End Sub)
        End Function

        Private Function Fault(code As String, message As String) As Byte()
            Return Envelope(
                Sub(writer)
                    writer.WriteStartElement("soap", "Fault", SoapNamespace)
                    writer.WriteElementString("faultcode", code)
                    writer.WriteElementString("faultstring", message)
                    ' Without detail a SOAP 1.1 fault reads as one of the headers.
                    writer.WriteElementString("detail", String.Empty)
                    writer.WriteEndElement()
                End Sub)
        End Function

        Private Function Envelope(writeBody As Action(Of XmlWriter)) As Byte()
            Using stream As New MemoryStream()
                Using writer As XmlWriter = XmlWriter.Create(stream, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
                    writer.WriteStartDocument()
                    writer.WriteStartElement("soap", "Envelope", SoapNamespace)
                    writer.WriteStartElement("soap", "Body", SoapNamespace)
                    writeBody(writer)
                    writer.WriteEndDocument()
                End Using
                Return stream.ToArray()
            End Using
        End Function

    End Module

End Namespace
