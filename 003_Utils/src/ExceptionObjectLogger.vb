Imports log4net
Imports log4net.ObjectRenderer
Imports System.IO

''' <summary>
''' <para>log4net ObjectRenderer that renders an exception and its chain of inner exceptions,
''' displaying the contents of the exception Data property for each exception.</para>
''' <example><para>For example, to replace log4net's default XmlObjectRenderer with the
''' ExceptionObjectLogger in an application, call this in Main():
''' <code>XmlConfigurator.Configure()
''' Dim rep As log4net.Repository.ILoggerRepository = LogManager.GetRepository()
''' rep.RendererMap.Put(GetType(Exception), New ExceptionObjectLogger())
''' </code></para></example>
''' </summary>
Public Class ExceptionObjectLogger
    Implements IObjectRenderer

    Public Sub RenderObject(rendererMap As RendererMap, obj As Object, writer As TextWriter) Implements IObjectRenderer.RenderObject
        ' DirectCast turns a null obj into Nothing, which goes to the default renderer below. Any
        ' object that is not an Exception raises InvalidCastException.
        Dim ex = DirectCast(obj, Exception)
        If ex Is Nothing Then
            rendererMap.DefaultRenderer.RenderObject(rendererMap, obj, writer)
            Exit Sub
        End If

        'loop all exceptions and their inner exception
        Do While (ex IsNot Nothing)
            'render exception
            rendererMap.DefaultRenderer.RenderObject(rendererMap, ex, writer)
            ' The exception above goes through DefaultRenderer rather than a lookup by type. With
            ' this renderer registered for Exception, a lookup would return this renderer and
            ' recurse without end.
            writer.WriteLine()
            'render exception data
            Me.RenderExceptionData(rendererMap, ex, writer)
            ' The outermost exception comes first, and its Data entries follow it before its inner
            ' cause is rendered.
            ex = ex.InnerException
        Loop
    End Sub

    Private Sub RenderExceptionData(rendererMap As RendererMap, ex As Exception, writer As TextWriter)
        Dim enumerator = ex.Data.GetEnumerator
        Do While (enumerator.MoveNext)
            Dim entry = CType(enumerator.Current, DictionaryEntry)
            'write key
            If TypeOf entry.Key Is String Then
                writer.Write(entry.Key)
            Else
                ' Keys and values that are not strings use the renderer registered for their type.
                ' An Exception stored in Data is therefore expanded with its own chain.
                Dim keyRenderer = rendererMap.Get(entry.Key.GetType)
                keyRenderer.RenderObject(rendererMap, entry.Key, writer)
            End If
            writer.Write(": ")
            'write value
            If entry.Value Is Nothing Then
                writer.Write("Nothing")
            ElseIf TypeOf entry.Value Is String Then
                writer.Write(entry.Value)
            Else
                Dim iorRenderer = rendererMap.Get(entry.Value.GetType)
                iorRenderer.RenderObject(rendererMap, entry.Value, writer)
            End If
            writer.WriteLine()
        Loop
    End Sub
End Class
