Imports System.Data.SQLite

''' <summary>
''' One SQLite file in the data folder. Every call opens its own connection, so background tasks
''' may call it too. Errors reach the caller.
''' </summary>
Public Class DatabaseHelper

    ''' <summary>
    ''' Each table with its columns. InitializeDatabase creates what is missing of these.
    ''' </summary>
    Private Shared ReadOnly _tables As New Dictionary(Of String, String()) From {
        {"weighments", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "company_id INTEGER", "branch_id INTEGER", "slip_number TEXT",
            "weigh_date TEXT", "weigh_type TEXT", "vehicle_id INTEGER", "vehicle_number TEXT", "vehicle_type_id INTEGER",
            "vehicle_type TEXT", "party_id INTEGER", "party_name TEXT", "mobile TEXT", "sub_party_id INTEGER", "sub_party TEXT",
            "material_id INTEGER", "material_name TEXT", "gross_weight REAL DEFAULT 0", "gross_time TEXT",
            "tare_weight REAL DEFAULT 0", "tare_time TEXT", "net_weight REAL DEFAULT 0", "deduction_weight REAL DEFAULT 0",
            "final_weight REAL DEFAULT 0", "rate REAL DEFAULT 0", "amount REAL DEFAULT 0", "charges REAL DEFAULT 0",
            "payment_mode TEXT", "status TEXT", "sync_status TEXT", "no_of_bags REAL DEFAULT 0", "bag_weight REAL DEFAULT 0"}},
        {"users", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "username TEXT UNIQUE", "password TEXT",
            "must_change_password INTEGER DEFAULT 0", "company_id INTEGER DEFAULT 1", "branch_id INTEGER DEFAULT 1"}},
        {"settings", {"setting_key TEXT PRIMARY KEY", "setting_value TEXT"}},
        {"activity_log", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "user_id INTEGER", "action TEXT", "details TEXT", "created_at TEXT"}},
        {"parties", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "name TEXT", "status INTEGER DEFAULT 1"}},
        {"materials", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "name TEXT", "status INTEGER DEFAULT 1"}},
        {"daily_accounts", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "account_date TEXT", "operator_id INTEGER", "branch_id INTEGER",
            "total_collected REAL DEFAULT 0", "handover_amount REAL DEFAULT 0", "handover_to TEXT", "status TEXT"}},
        {"account_expenses", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "account_id INTEGER", "description TEXT",
            "amount REAL DEFAULT 0", "expense_date TEXT"}},
        {"print_settings", {"id INTEGER PRIMARY KEY AUTOINCREMENT", "field_name TEXT UNIQUE",
            "label_is_visible INTEGER DEFAULT 1", "label_font_size INTEGER DEFAULT 10", "label_is_bold INTEGER DEFAULT 0",
            "label_x INTEGER DEFAULT 0", "label_y INTEGER DEFAULT 0",
            "data_is_visible INTEGER DEFAULT 1", "data_font_size INTEGER DEFAULT 10", "data_is_bold INTEGER DEFAULT 1",
            "data_x INTEGER DEFAULT 0", "data_y INTEGER DEFAULT 0"}}
    }

    ''' <summary>
    ''' The slip's fields in two columns of the data area, between the header line at 145 and the
    ''' divider at 420, in the order PrintService.RenderSlip draws them.
    ''' </summary>
    Private Shared ReadOnly _slipColumns As String()() = {
        New String() {"slip_number", "weighment_type", "vehicle_number", "vehicle_type", "party_name", "sub_party",
                      "phone", "material_name", "no_of_bags", "bag_weight", "payment_mode"},
        New String() {"gross_weight", "gross_time", "tare_weight", "tare_time", "net_weight", "deduction_weight",
                      "final_weight", "rate", "amount", "charges"}
    }

    ''' <summary>
    ''' InitializeDatabase hashes this value when it seeds the admin row. That row gets
    ''' must_change_password = 1, so frmLogin opens frmChangePassword at the admin's first login.
    ''' </summary>
    Public Const DefaultAdminPassword As String = "admin123"

    ''' <summary>
    ''' Every helper call gets a fresh connection to the file at AppPathManager.DatabasePath.
    ''' BusyTimeout=5000 makes SQLite wait up to 5000 ms for a lock held by another connection, such
    ''' as a background task's, before it fails.
    ''' </summary>
    Private Shared Function OpenConnection() As SQLiteConnection
        Dim conn As New SQLiteConnection($"Data Source={AppPathManager.DatabasePath};BusyTimeout=5000")
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Keys are the parameter names exactly as written in the SQL, "@" included. A Nothing value is
    ''' sent as DBNull.Value, so it is stored as SQL NULL.
    ''' </summary>
    Private Shared Function CreateCommand(conn As SQLiteConnection, sql As String, params As Dictionary(Of String, Object)) As SQLiteCommand
        Dim cmd As New SQLiteCommand(sql, conn)
        If params IsNot Nothing Then
            For Each p In params
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
        End If
        Return cmd
    End Function

    Public Shared Function ExecuteQuery(sql As String, params As Dictionary(Of String, Object)) As DataTable
        ' The Using block disposes the adapter, the command and the connection after Fill. The
        ' filled DataTable does not depend on them and stays usable.
        Using conn = OpenConnection(), cmd = CreateCommand(conn, sql, params), adapter As New SQLiteDataAdapter(cmd)
            Dim dt As New DataTable()
            adapter.Fill(dt)
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row. It gives Nothing when no row matches and
    ''' DBNull.Value for a stored NULL; GetSetting and UC_Weighment.MasterId test for Nothing.
    ''' </summary>
    Public Shared Function ExecuteScalar(sql As String, params As Dictionary(Of String, Object)) As Object
        Using conn = OpenConnection(), cmd = CreateCommand(conn, sql, params)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows affected, or for an INSERT the new row's id.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(sql As String, params As Dictionary(Of String, Object)) As Integer
        Using conn = OpenConnection(), cmd = CreateCommand(conn, sql, params)
            Dim rows = cmd.ExecuteNonQuery()
            ' The statement is treated as an INSERT only when it starts with that keyword, so
            ' INSERT OR REPLACE counts too. An INSERT OR IGNORE that skips its row reports 0 and
            ' falls through to return 0. LastInsertRowId belongs to this connection, so it must be
            ' read here before the connection closes. Example: a new party stored with id 7
            ' returns 7, not the row count 1.
            If rows > 0 AndAlso sql.TrimStart().StartsWith("INSERT", StringComparison.OrdinalIgnoreCase) Then
                Return CInt(conn.LastInsertRowId)
            End If
            Return rows
        End Using
    End Function

    ''' <summary>
    ''' Creates the missing tables and columns, then seeds the admin user and the slip layout when
    ''' they are not there.
    ''' </summary>
    Public Shared Sub InitializeDatabase()
        ' The database folder is created before the first connection opens, because SQLite cannot
        ' create the file inside a folder that does not exist.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(AppPathManager.DatabasePath))
        For Each table In _tables
            ' CREATE TABLE IF NOT EXISTS leaves an existing table untouched. Columns added to
            ' _tables after the table was first made are therefore handled by the loop below.
            ExecuteNonQuery($"CREATE TABLE IF NOT EXISTS {table.Key} ({String.Join(", ", table.Value)})", Nothing)
            Dim existing = ExecuteQuery($"PRAGMA table_info({table.Key})", Nothing).Rows.Cast(Of DataRow)().Select(Function(r) r("name").ToString()).ToList()
            For Each column In table.Value
                ' The column name is the first word of its definition; for example, "gross_weight
                ' REAL DEFAULT 0" gives "gross_weight".
                If Not existing.Contains(column.Split(" "c)(0)) Then
                    ' SQLite does not allow ADD COLUMN with a UNIQUE constraint, so " UNIQUE" is
                    ' removed. A column added this way therefore has no uniqueness rule, unlike
                    ' one made by CREATE TABLE.
                    ExecuteNonQuery($"ALTER TABLE {table.Key} ADD COLUMN {column.Replace(" UNIQUE", "")}", Nothing)
                End If
            Next
        Next

        ' The admin row is seeded only while no user named "admin" exists, so calling this method
        ' again adds no duplicate.
        If Convert.ToInt32(ExecuteScalar("SELECT COUNT(*) FROM users WHERE username=@u", New Dictionary(Of String, Object) From {{"@u", "admin"}})) = 0 Then
            ExecuteNonQuery("INSERT INTO users (username, password, must_change_password) VALUES (@u, @p, 1)",
                New Dictionary(Of String, Object) From {{"@u", "admin"}, {"@p", SecurityHelper.Instance.HashPassword(DefaultAdminPassword)}})
        End If

        ' Slip field positions: label x = 60 + col*380, data x = 240 + col*380, and row y = 152 +
        ' i*24, with label and data on the same y. For example, col 1, i 2 ("tare_weight") gives a
        ' label at (440, 200) and data at (620, 200). The last left field, i 10, sits at y 392,
        ' above the 420 divider. When field_name is UNIQUE, INSERT OR IGNORE skips fields that
        ' already exist, so positions edited later are not reset on the next start.
        For col = 0 To _slipColumns.Length - 1
            For i = 0 To _slipColumns(col).Length - 1
                Dim y = 152 + i * 24
                ExecuteNonQuery("INSERT OR IGNORE INTO print_settings (field_name, label_x, label_y, data_x, data_y) VALUES (@fn, @lx, @y, @dx, @y)",
                    New Dictionary(Of String, Object) From {{"@fn", _slipColumns(col)(i)}, {"@lx", 60 + col * 380}, {"@dx", 240 + col * 380}, {"@y", y}})
            Next
        Next
    End Sub

    ''' <summary>
    ''' Both a missing row (Nothing) and a stored NULL return defaultValue. A stored empty text is
    ''' returned as it is, not replaced by the default.
    ''' </summary>
    Public Shared Function GetSetting(key As String, defaultValue As String) As String
        Dim val = ExecuteScalar("SELECT setting_value FROM settings WHERE setting_key=@k", New Dictionary(Of String, Object) From {{"@k", key}})
        Return If(val Is Nothing OrElse val Is DBNull.Value, defaultValue, val.ToString())
    End Function

    ''' <summary>
    ''' setting_key is the primary key, so INSERT OR REPLACE keeps one row per key and overwrites
    ''' the old value. The id that ExecuteNonQuery returns for an INSERT is ignored here.
    ''' </summary>
    Public Shared Sub SaveSetting(key As String, value As String)
        ExecuteNonQuery("INSERT OR REPLACE INTO settings (setting_key, setting_value) VALUES (@k, @v)",
            New Dictionary(Of String, Object) From {{"@k", key}, {"@v", value}})
    End Sub

    ''' <summary>
    ''' user_id comes from SessionManager. Before a login it is still the Integer default, 0. The
    ''' time is local time in a text form that sorts in date order.
    ''' </summary>
    Public Shared Sub LogActivity(action As String, details As String)
        ExecuteNonQuery("INSERT INTO activity_log (user_id, action, details, created_at) VALUES (@uid, @a, @d, @t)",
            New Dictionary(Of String, Object) From {{"@uid", SessionManager.UserId}, {"@a", action}, {"@d", details},
                                                    {"@t", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}})
    End Sub

    ''' <summary>
    ''' The logo's path from the Company_LogoPath setting; "" when none is set.
    ''' </summary>
    Public Shared Function GetCompanyLogoPath() As String
        Return GetSetting("Company_LogoPath", "")
    End Function
End Class
