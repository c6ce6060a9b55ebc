Namespace Database

    ''' <summary>A map opened on a surface: its database and the file it is kept in.</summary>
    Public Class SMSite
        ''' <summary>
        ''' This is the map the site shows, and it can be replaced through Database.
        ''' </summary>
        Private m_db As SMDB
        Private m_path As String

        Public Sub New(ByVal db As SMDB, ByVal filePath As String)
            m_db = db
            m_path = filePath
        End Sub

        Public Property Database() As SMDB
            Get
                Return m_db
            End Get
            Set(ByVal value As SMDB)
                m_db = value
            End Set
        End Property

        Public Property FilePath() As String
            Get
                Return m_path
            End Get
            Set(ByVal value As String)
                m_path = value
            End Set
        End Property

        Public ReadOnly Property Name() As String
            Get
                ' For example, "north.smp" gives "north". A null path is treated as an empty one.
                Return System.IO.Path.GetFileNameWithoutExtension(If(m_path, ""))
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

End Namespace
