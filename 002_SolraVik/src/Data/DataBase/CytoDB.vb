Imports SolraVik.Serializing

Namespace Data.DataBase
    <Serializable()>
    Public MustInherit Class CytoDB
        Protected _dataset As DataSet
        Protected _sourceFolder As String
        Public databaseRelease As Serializing.Serializing.VersionTrackableClass

        Protected _dbFilename As String
        Public Shared ReadOnly Property getCurrentRelease As Serializing.Serializing.VersionTrackableClass
            Get
                Return CURRENT_VERSION
            End Get
        End Property

        Public Shared ReadOnly CURRENT_VERSION As Serializing.Serializing.VersionTrackableClass = New Serializing.Serializing.VersionTrackableClass(New Date(2016, 12, 6))

        ''' <summary>
        ''' when adding or deleting stuff in this function the dll should then be outdated and will throw <see cref="SolraVik.Data.DataBase.CytoDB.DatabaseVersionOutOfDateException"></see> 
        ''' </summary>
        Protected MustOverride Sub defineDataStructure()


        ''' <summary>
        ''' creates original empty database
        ''' </summary>
        Public Sub New(ByVal sourcefolder As String)
            Me.databaseRelease = CURRENT_VERSION
            defineDataStructure()
            Me._sourceFolder = sourcefolder
        End Sub

        ''' <summary>
        ''' will check if the database is current with this version, otherwise it will delete the file an throw an versionOutOfDateException.
        ''' this should facilitate the updating of the database structure with changed dlls.
        ''' the version is kept in the classfiles.
        ''' </summary>
        Public Function loadDBfromFile(sourcefolder As String) As CytoDB
            Dim dbfilename As String = IO.Path.Combine(sourcefolder, Me._dbFilename)
            If IO.File.Exists(dbfilename) Then
                Dim db As CytoDB = Nothing
                Try
                    db = CType(loadFromFile(dbfilename), CytoDB)
                Catch
                    Throw New DatabaseNotFoundException()
                End Try
                If (IsNothing(db.databaseRelease) OrElse db.databaseRelease.IsOlderThan(getCurrentRelease)) Then
                    ' for older files the database is definitively outdated as files stored in 2014 would already have the newest version stored.
                    IO.File.Delete(dbfilename)
                    Throw New DatabaseVersionOutOfDateException()
                End If

                Return db
            Else
                Throw New DatabaseNotFoundException()
            End If
        End Function
        Public Sub DeleteCurrentDatabaseFile(folder As String)
            Dim dbfilename As String = IO.Path.Combine(folder, Me._dbFilename)
            IO.File.Delete(dbfilename)
        End Sub

        ''' <summary>
        ''' writes this instance to the <see cref="SolraVik.Data.DataBase.CytoDB.SourceFolder"></see> location as hidden file
        ''' </summary>
        Public Sub writeToFolder()
            If Not Equals(_dataset, Nothing) Then
                Dim destination As String = IO.Path.Combine(SourceFolder, _dbFilename).ToString
                Serializing.Serializing.SaveToFile(destination, Me)
                IO.File.SetAttributes(destination, IO.FileAttributes.Hidden)
            End If
        End Sub
        ''' <summary>
        ''' gets the dataset stored in this Database
        ''' </summary>
        Public ReadOnly Property data As DataSet
            Get
                Return Me._dataset
            End Get
        End Property

        Public ReadOnly Property SourceFolder As String
            Get
                Return Me._sourceFolder
            End Get
        End Property

        Public Class CytoDbException : Inherits Exception
            Sub New(msg As String)
                MyBase.New(msg)
            End Sub
            Sub New(msg As String, innerEx As Exception)
                MyBase.New(msg, innerEx)
            End Sub
        End Class
        Public Class DatabaseNotFoundException : Inherits CytoDbException
            Sub New()
                MyBase.New("There is not databasefile yet!")
            End Sub
        End Class
        Public Class DatabaseVersionOutOfDateException : Inherits CytoDbException
            Sub New()
                MyBase.New("The current dll has a newer version of the database, it needs to be regenerated!")
            End Sub
        End Class
        Public Class couldNotWriteDatabaseException : Inherits CytoDbException
            Private _unwrittenDBobject As CytoDB
            Sub New(message As String, db As CytoDB)
                MyBase.New(message)
                _unwrittenDBobject = db
            End Sub
            Sub New(messag As String, innerEx As Exception, db As CytoDB)
                MyBase.New(messag, innerEx)
                _unwrittenDBobject = db
            End Sub

            ReadOnly Property UnwrittenDB As CytoDB
                Get
                    Return _unwrittenDBobject
                End Get
            End Property
        End Class
        Public Class DatabaseIncorrectException : Inherits CytoDbException
            Sub New()
                MyBase.New("The database is not corresponding to this location. It may have been moved.")
            End Sub
        End Class
    End Class
End Namespace
