/*
 * Dialog that edits a database connection string for SQL Server, Oracle, MySQL or Access.
 * Assigning ConnectionString decrypts an existing string and parses it into the radio buttons and
 * fields, and the KeepAccessFileMode, ReadOnlyMode and EncryptCredentials setters change how the
 * result is built. The data source drop-down offers an Access file picker or a network list of SQL
 * Server instances, and the catalog drop-down lists databases on the chosen SQL Server. On Ok,
 * PrepareConnectionString rebuilds m_ConnectionString from the fields, and the ConnectionString
 * getter returns that value.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.Widgets.CSControls.ConnectionStringWizard {
	public class ConnectionStringWizard : System.Windows.Forms.Form {
		internal System.Windows.Forms.CheckBox chkReadOnly;
		internal System.Windows.Forms.ComboBox tbInitialCatalog;
		internal System.Windows.Forms.ComboBox tbDataSource;
		internal System.Windows.Forms.Label lblPassword;
		internal System.Windows.Forms.Label lblUserId;
		internal System.Windows.Forms.Label lblInitialCatalog;
		internal System.Windows.Forms.Label lblDataSource;
		internal System.Windows.Forms.TextBox tbPassword;
		internal System.Windows.Forms.TextBox tbUserId;
		internal System.Windows.Forms.RadioButton rbAccess;
		internal System.Windows.Forms.RadioButton rbMySQL;
		internal System.Windows.Forms.RadioButton rbOracle;
		internal System.Windows.Forms.RadioButton rbSQLServer;
		internal System.Windows.Forms.Button cmdCancel;
		internal System.Windows.Forms.Button cmdOk;
		internal System.Windows.Forms.OpenFileDialog DBOpenFileDialog;

		/// <summary>
		/// m_ReadOnlyMode decides whether PrepareConnectionString appends Mode=Read. It follows the
		/// check box unless ReadOnlyMode has fixed it.
		/// </summary>
		private bool m_ReadOnlyMode = default(bool);
		private bool m_KeepAccessFileMode = default(bool);
		private bool m_EncryptCredentials = default(bool);
		private string m_ConnectionString = string.Empty;
		/// <summary>
		/// Set while ReadOnlyMode changes the check box, so chkReadOnly_CheckedChanged returns
		/// early during that programmatic change.
		/// </summary>
		private bool m_LockEvents = default(bool);

		/// <summary>
		/// Stays null until Translate runs, and until then _LNG returns each default text.
		/// </summary>
		private System.Collections.Hashtable _languageTokens;

		private System.ComponentModel.IContainer components = null;

		#region Designer Generated Code

		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			// Designer-owned components are released only on explicit disposal, not on the
			// finalizer path.
			if (disposing && components != null) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConnectionStringWizard));
			this.chkReadOnly = new System.Windows.Forms.CheckBox();
			this.tbInitialCatalog = new System.Windows.Forms.ComboBox();
			this.tbDataSource = new System.Windows.Forms.ComboBox();
			this.lblPassword = new System.Windows.Forms.Label();
			this.lblUserId = new System.Windows.Forms.Label();
			this.lblInitialCatalog = new System.Windows.Forms.Label();
			this.lblDataSource = new System.Windows.Forms.Label();
			this.tbPassword = new System.Windows.Forms.TextBox();
			this.tbUserId = new System.Windows.Forms.TextBox();
			this.rbAccess = new System.Windows.Forms.RadioButton();
			this.rbMySQL = new System.Windows.Forms.RadioButton();
			this.rbOracle = new System.Windows.Forms.RadioButton();
			this.rbSQLServer = new System.Windows.Forms.RadioButton();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOk = new System.Windows.Forms.Button();
			this.DBOpenFileDialog = new System.Windows.Forms.OpenFileDialog();
			this.SuspendLayout();
			//
			//chkReadOnly
			//
			this.chkReadOnly.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.chkReadOnly.AutoSize = true;
			this.chkReadOnly.Location = new System.Drawing.Point(305, 15);
			this.chkReadOnly.Name = "chkReadOnly";
			this.chkReadOnly.Size = new System.Drawing.Size(76, 17);
			this.chkReadOnly.TabIndex = 29;
			this.chkReadOnly.Text = "Read Only";
			this.chkReadOnly.UseVisualStyleBackColor = true;
			this.chkReadOnly.CheckedChanged += new System.EventHandler(this.chkReadOnly_CheckedChanged);
			//
			//tbInitialCatalog
			//
			this.tbInitialCatalog.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.tbInitialCatalog.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.tbInitialCatalog.FormattingEnabled = true;
			this.tbInitialCatalog.Location = new System.Drawing.Point(89, 147);
			this.tbInitialCatalog.Name = "tbInitialCatalog";
			this.tbInitialCatalog.Size = new System.Drawing.Size(286, 21);
			this.tbInitialCatalog.TabIndex = 4;
			this.tbInitialCatalog.DropDown += new System.EventHandler(this.tbInitialCatalog_DropDown);
			//
			//tbDataSource
			//
			this.tbDataSource.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.tbDataSource.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.tbDataSource.FormattingEnabled = true;
			this.tbDataSource.Location = new System.Drawing.Point(89, 68);
			this.tbDataSource.Name = "tbDataSource";
			this.tbDataSource.Size = new System.Drawing.Size(286, 21);
			this.tbDataSource.TabIndex = 1;
			this.tbDataSource.DropDown += new System.EventHandler(this.tbDataSource_DropDown);
			//
			//lblPassword
			//
			this.lblPassword.Location = new System.Drawing.Point(7, 124);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(80, 13);
			this.lblPassword.TabIndex = 26;
			this.lblPassword.Text = "Password";
			this.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//lblUserId
			//
			this.lblUserId.Location = new System.Drawing.Point(7, 98);
			this.lblUserId.Name = "lblUserId";
			this.lblUserId.Size = new System.Drawing.Size(80, 13);
			this.lblUserId.TabIndex = 24;
			this.lblUserId.Text = "User Id";
			this.lblUserId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//lblInitialCatalog
			//
			this.lblInitialCatalog.Enabled = false;
			this.lblInitialCatalog.Location = new System.Drawing.Point(7, 151);
			this.lblInitialCatalog.Name = "lblInitialCatalog";
			this.lblInitialCatalog.Size = new System.Drawing.Size(80, 13);
			this.lblInitialCatalog.TabIndex = 22;
			this.lblInitialCatalog.Text = "Initial Catalog";
			this.lblInitialCatalog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//lblDataSource
			//
			this.lblDataSource.Location = new System.Drawing.Point(7, 72);
			this.lblDataSource.Name = "lblDataSource";
			this.lblDataSource.Size = new System.Drawing.Size(80, 13);
			this.lblDataSource.TabIndex = 20;
			this.lblDataSource.Text = "Data Source";
			this.lblDataSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//tbPassword
			//
			this.tbPassword.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.tbPassword.Location = new System.Drawing.Point(89, 121);
			this.tbPassword.Name = "tbPassword";
			this.tbPassword.PasswordChar = '*';
			this.tbPassword.Size = new System.Drawing.Size(286, 20);
			this.tbPassword.TabIndex = 3;
            //
			//tbUserId
			//
			this.tbUserId.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.tbUserId.Location = new System.Drawing.Point(89, 95);
			this.tbUserId.Name = "tbUserId";
			this.tbUserId.Size = new System.Drawing.Size(286, 20);
			this.tbUserId.TabIndex = 2;
			//
			//rbAccess
			//
			this.rbAccess.Image = ((System.Drawing.Image)resources.GetObject("rbAccess.Image"));
			this.rbAccess.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.rbAccess.Location = new System.Drawing.Point(124, 36);
			this.rbAccess.Name = "rbAccess";
			this.rbAccess.Size = new System.Drawing.Size(106, 24);
			this.rbAccess.TabIndex = 18;
			this.rbAccess.Text = "MS Acces";
			this.rbAccess.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.rbAccess.UseVisualStyleBackColor = true;
			//
			//rbMySQL
			//
			this.rbMySQL.Image = ((System.Drawing.Image)resources.GetObject("rbMySQL.Image"));
			this.rbMySQL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.rbMySQL.Location = new System.Drawing.Point(9, 36);
			this.rbMySQL.Name = "rbMySQL";
			this.rbMySQL.Size = new System.Drawing.Size(90, 24);
			this.rbMySQL.TabIndex = 17;
			this.rbMySQL.Text = "MySQL";
			this.rbMySQL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.rbMySQL.UseVisualStyleBackColor = true;
			//
			//rbOracle
			//
			this.rbOracle.Image = ((System.Drawing.Image)resources.GetObject("rbOracle.Image"));
			this.rbOracle.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.rbOracle.Location = new System.Drawing.Point(124, 10);
			this.rbOracle.Name = "rbOracle";
			this.rbOracle.Size = new System.Drawing.Size(90, 24);
			this.rbOracle.TabIndex = 16;
			this.rbOracle.Text = "Oracle";
			this.rbOracle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.rbOracle.UseVisualStyleBackColor = true;
			//
			//rbSQLServer
			//
			this.rbSQLServer.Checked = true;
			this.rbSQLServer.Image = ((System.Drawing.Image)resources.GetObject("rbSQLServer.Image"));
			this.rbSQLServer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.rbSQLServer.Location = new System.Drawing.Point(9, 10);
			this.rbSQLServer.Name = "rbSQLServer";
			this.rbSQLServer.Size = new System.Drawing.Size(117, 24);
			this.rbSQLServer.TabIndex = 15;
			this.rbSQLServer.TabStop = true;
			this.rbSQLServer.Text = "SQL Server";
			this.rbSQLServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.rbSQLServer.UseVisualStyleBackColor = true;
			this.rbSQLServer.CheckedChanged += new System.EventHandler(this.rbSQLServer_CheckedChanged);
			//
			//cmdCancel
			//
			this.cmdCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdCancel.Location = new System.Drawing.Point(300, 179);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(75, 23);
			this.cmdCancel.TabIndex = 5;
			this.cmdCancel.Text = "&Cancel";
			this.cmdCancel.UseVisualStyleBackColor = true;
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			//
			//cmdOk
			//
			this.cmdOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdOk.Location = new System.Drawing.Point(219, 179);
			this.cmdOk.Name = "cmdOk";
			this.cmdOk.Size = new System.Drawing.Size(75, 23);
			this.cmdOk.TabIndex = 6;
			this.cmdOk.Text = "&Ok";
			this.cmdOk.UseVisualStyleBackColor = true;
			this.cmdOk.Click += new System.EventHandler(this.cmdOk_Click);
			//
			//DBOpenFileDialog
			//
			this.DBOpenFileDialog.Filter = "MS Access files (*.mdb;*.accdb)|*.mdb;*.accdb";
			this.DBOpenFileDialog.Title = "Select MS Access File";
			//
			//ConnectionStringWizard
			//
			this.AcceptButton = this.cmdOk;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(387, 214);
			this.Controls.Add(this.chkReadOnly);
			this.Controls.Add(this.tbInitialCatalog);
			this.Controls.Add(this.tbDataSource);
			this.Controls.Add(this.lblPassword);
			this.Controls.Add(this.lblUserId);
			this.Controls.Add(this.lblInitialCatalog);
			this.Controls.Add(this.lblDataSource);
			this.Controls.Add(this.tbPassword);
			this.Controls.Add(this.tbUserId);
			this.Controls.Add(this.rbAccess);
			this.Controls.Add(this.rbMySQL);
			this.Controls.Add(this.rbOracle);
			this.Controls.Add(this.rbSQLServer);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.cmdOk);
			this.Name = "ConnectionStringWizard";
			this.Text = "ConnectionString Wizard";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion Designer Generated Code

		#region Constructors

			public ConnectionStringWizard()
			{
				InitializeComponent();

				// Copies the current system window color, as a plain ARGB value, onto the four
				// input fields.
				Int32 backColor =  System.Drawing.SystemColors.Window.ToArgb();

				this.tbDataSource.BackColor = Color.FromArgb(backColor);
				this.tbUserId.BackColor = Color.FromArgb(backColor);
				this.tbPassword.BackColor = Color.FromArgb(backColor);
				this.tbInitialCatalog.BackColor = Color.FromArgb(backColor);
		}

	#endregion Constructors

	#region Properties

			/// <summary>
			/// The getter returns only the string built on Ok by PrepareConnectionString. Assigning
			/// a value fills the controls but leaves m_ConnectionString unchanged until Ok is
			/// pressed.
			/// </summary>
			public string ConnectionString {
				get { return m_ConnectionString; }
				set {
					//decrypt if encrypted
					value = CryptUtility.SmartAutoDecrypt(value);
					// Each recognized type checks its radio button, which fires
					// rbSQLServer_CheckedChanged and so enables or disables the catalog field. Any
					// other type leaves the form as it was.
					switch(DBUtility.GetConnectionStringType(value)) {
						// A bare file path goes straight into the data source field. This is the
						// same form that KeepAccessFileMode produces for an Access string with no
						// credentials.
						case DBUtility.CONN_STRING_TYPE.ACCESS_FILE:
							rbAccess.Checked = true;
							tbDataSource.Text = value;
							break;
						case DBUtility.CONN_STRING_TYPE.ACCESS_JET:
							rbAccess.Checked = true;
							tbDataSource.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.DATA_SOURCE );
							tbInitialCatalog.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.INITIAL_CATALOG );
							tbUserId.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.USER_ID );
							tbPassword.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.PASSWORD );
							// Setting Checked fires chkReadOnly_CheckedChanged, so m_ReadOnlyMode
							// follows the parsed string.
							chkReadOnly.Checked = DBUtility.IsReadOnlyConnectionString( value );
							break;
						case DBUtility.CONN_STRING_TYPE.MYSQL:
							rbMySQL.Checked = true;
							tbDataSource.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.DATA_SOURCE );
							tbInitialCatalog.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.INITIAL_CATALOG );
							tbUserId.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.USER_ID );
							tbPassword.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.PASSWORD );
							chkReadOnly.Checked = DBUtility.IsReadOnlyConnectionString( value );
							break;
						case DBUtility.CONN_STRING_TYPE.ORACLE_MICROSOFT:
						case DBUtility.CONN_STRING_TYPE.ORACLE_CLIENT:
							rbOracle.Checked = true;
							tbDataSource.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.DATA_SOURCE );
							tbInitialCatalog.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.INITIAL_CATALOG );
							tbUserId.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.USER_ID );
							tbPassword.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.PASSWORD );
							chkReadOnly.Checked = DBUtility.IsReadOnlyConnectionString( value );
							break;
						case DBUtility.CONN_STRING_TYPE.SQLSERVER:
							rbSQLServer.Checked = true;
							tbDataSource.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.DATA_SOURCE );
							tbInitialCatalog.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.INITIAL_CATALOG );
							tbUserId.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.USER_ID );
							tbPassword.Text = DBUtility.GetConnectionStringParam( value, DBUtility.CONN_STRING_PARAM.PASSWORD );
							chkReadOnly.Checked = DBUtility.IsReadOnlyConnectionString( value );
							break;
					}
				}
			}

			public bool KeepAccessFileMode
			{
				set{m_KeepAccessFileMode = value;}
			}
			public bool ReadOnlyMode
			{
				set{
					// The lock stops the handler from running while Checked is set here, and
					// disabling the check box keeps the user from changing the forced value.
					m_LockEvents = true;
					m_ReadOnlyMode = value;
					chkReadOnly.Enabled = false;
					chkReadOnly.Checked = value;
					m_LockEvents = false;
				}
			}
			public bool EncryptCredentials
			{
				set{m_EncryptCredentials = value;}
			}

	#endregion Properties

	#region Events

		private void cmdOk_Click(System.Object sender, System.EventArgs e)
			{
				// A blank data source, or a blank catalog for SQL Server, leaves the
				// dialog open without a message.
				if (string.IsNullOrEmpty(tbDataSource.Text.Trim())) return;
				if (rbSQLServer.Checked)
				{

					if (string.IsNullOrEmpty(tbInitialCatalog.Text.Trim())) return;
				}
				// Assigning DialogResult closes a modally shown form, so the string must be built
				// first. The Ok button has no DialogResult of its own.
				PrepareConnectionString();
				DialogResult = DialogResult.OK;
			}

		private void cmdCancel_Click(System.Object sender, System.EventArgs e)
			{
				DialogResult = DialogResult.Cancel;
		}

		private void rbSQLServer_CheckedChanged(System.Object sender, System.EventArgs e)
			{
				// Only SQL Server uses the catalog field, and PrepareConnectionString writes
				// Initial Catalog only for SQL Server.
				tbInitialCatalog.Enabled = rbSQLServer.Checked;
				lblInitialCatalog.Enabled = rbSQLServer.Checked;
		}

		private void rbAccess_CheckedChanged(System.Object sender, System.EventArgs e)
			{
		}
		/// <summary>
		/// Puts the chosen file path into the data source field. Cancelling the file dialog keeps
		/// the previous text.
		/// </summary>
		private void SelectAccessFile()
		{
			DialogResult _choice = default(DialogResult);
			_choice = DBOpenFileDialog.ShowDialog();
			if(_choice == DialogResult.OK) {
				tbDataSource.Text = DBOpenFileDialog.FileName;
			}
		}

		void _CloseDropBox()
		{
			tbDataSource.Capture = false;
		}

		private void tbDataSource_DropDown(object sender, System.EventArgs e)
		{
			// The list is rebuilt each time it opens. For Oracle and MySQL it stays empty, so
			// those data sources are typed by hand.
			tbDataSource.Items.Clear();
			if(rbAccess.Checked) {
				SelectAccessFile();
				// BeginInvoke queues the capture release so it runs after this DropDown handler
				// has returned.
				tbDataSource.BeginInvoke(new MethodInvoker(_CloseDropBox));
			} else if(rbSQLServer.Checked) {
				// (local) is offered first, and it stays in the list even if the enumeration finds
				// nothing or fails.
				tbDataSource.Items.Add("(local)");
				System.Data.DataTable tbl = null;
				try {
					Cursor.Current = Cursors.WaitCursor;
					//retrieve servers
					tbl = System.Data.Sql.SqlDataSourceEnumerator.Instance.GetDataSources();
					//fill in the sources
					foreach (System.Data.DataRow r in tbl.Rows)
					{
						if (string.IsNullOrEmpty(r["InstanceName"].ToString()))
						{
							tbDataSource.Items.Add(r["ServerName"]);
						}
						else
						{
							// A named instance is listed as server\instance: ServerName SRV1 with
							// InstanceName SQLEXPRESS gives SRV1\SQLEXPRESS. A default instance is
							// listed by server name alone.
							tbDataSource.Items.Add(r["ServerName"] + "\\" + r["InstanceName"]);
						}

					}
				} catch(Exception ex) {
					VBNetUtility.ErrHandler(ex,"");
				} finally {
					Cursor.Current = Cursors.Default;
					//destroy any resources
					if(tbl != null) {
						tbl.Dispose();
					}
				}
			}

		}

		private void tbInitialCatalog_DropDown(object sender, System.EventArgs e)
		{
			tbInitialCatalog.Items.Clear();

			// The query runs only for SQL Server when there is data source text. Otherwise the
			// cleared list stays empty.
			if(rbSQLServer.Checked & (!string.IsNullOrEmpty(tbDataSource.Text))) {
				System.Data.SqlClient.SqlConnection cnn = null;
				System.Data.SqlClient.SqlCommand cmd = null;
				System.Data.SqlClient.SqlDataReader rdr = null;
				try {
					Cursor.Current = Cursors.WaitCursor;

					System.Data.SqlClient.SqlConnectionStringBuilder connBuilder = new System.Data.SqlClient.SqlConnectionStringBuilder();
					connBuilder.DataSource = tbDataSource.Text;
					// A 5 second connect timeout limits how long the drop-down blocks on a server
					// that does not answer.
					connBuilder.ConnectTimeout = 5;
					//see if the user has set security connections
					if(string.IsNullOrEmpty(tbUserId.Text)) {
						connBuilder.IntegratedSecurity = true;
					} else {
						connBuilder.UserID = CryptUtility.SmartAutoDecrypt(tbUserId.Text);
						connBuilder.Password = CryptUtility.SmartAutoDecrypt(tbPassword.Text);
					}
					string connString = connBuilder.ConnectionString;
					//create connection
					cnn = new System.Data.SqlClient.SqlConnection(connString);
					cnn.Open();

					//create a command
					cmd = new System.Data.SqlClient.SqlCommand("exec sys.sp_databases", cnn);
					rdr = cmd.ExecuteReader();
					if(rdr.HasRows) {
						while(rdr.Read()) {
							string TableName = VBNetUtility.CSafeStr(rdr.GetString(0));
							// The comparison uses the lowered name, so MASTER or TempDB are
							// skipped too, while listed names keep their original casing.
							switch(TableName.ToLowerInvariant()) {
								case "master":
								case "model":
								case "tmpdb":
								case "tempdb":
										//ignore these system databases
									break;
								default:
									tbInitialCatalog.Items.Add(rdr.GetString(0));
									break;
							}
						}
					}
					//clean up
					rdr.Dispose();
					cmd.Dispose();
					cnn.Dispose();
				} catch(System.Data.SqlClient.SqlException sqlex) {
					// SQL Server connection or query failures are shown in a message box, and any
					// other exception goes to the shared error handler.
					Microsoft.VisualBasic.Interaction.MsgBox(sqlex.Message, Microsoft.VisualBasic.MsgBoxStyle.Exclamation, "SqlServer Connection");
				} catch(Exception ex) {
					VBNetUtility.ErrHandler(ex, "");
				} finally {
					Cursor.Current = Cursors.Default;
					//destroy any resources
					if(rdr != null)
						rdr.Dispose();
					if(cmd != null)
						cmd.Dispose();
					if(cnn != null)
						cnn.Dispose();
				}
			}
		}

		private void chkReadOnly_CheckedChanged(object sender, System.EventArgs e)
			{
				if(m_LockEvents) return;
			    // Outside ReadOnlyMode, the user's choice here decides whether Mode=Read is
			    // appended.
			    m_ReadOnlyMode = chkReadOnly.Checked;
			}

	#endregion Events

	#region Methods

		private void PrepareConnectionString()
		{
			//retrieve all information
			string strDataSource = tbDataSource.Text.Trim();
			string strChatalog = tbInitialCatalog.Text.Trim();
			string strUserId = tbUserId.Text.Trim();
			string strPassword = tbPassword.Text.Trim();
			// With EncryptCredentials set, each non-blank credential is encrypted and wrapped in
			// {{ and }}. Blank ones stay blank, so the SSPI check below still treats them as
			// empty.
			if(m_EncryptCredentials) {
				strUserId = string.IsNullOrEmpty(strUserId) ? "" : "{{" + CryptUtility.Encrypt(strUserId) + "}}";
				strPassword = string.IsNullOrEmpty(strPassword) ? "" : "{{" + CryptUtility.Encrypt(strPassword) + "}}";
			}

			//prepare connection string
			if(rbSQLServer.Checked)
			{
				// Only this provider gets Initial Catalog, and it takes no Mode=Read.
				m_ConnectionString = "Provider=sqloledb;Initial Catalog=" + strChatalog + ";";
			}
			else if(rbOracle.Checked)
			{
				m_ConnectionString = "Provider=msdaora;";
				if(m_ReadOnlyMode)
				{
					m_ConnectionString += "Mode=Read;";
				}
			}
			else if(rbMySQL.Checked)
			{
				m_ConnectionString = "Provider=MySQLProv;";
				if(m_ReadOnlyMode)
				{
					m_ConnectionString += "Mode=Read;";
				}
			}
			else if(rbAccess.Checked)
			{
				m_ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;";
				if(m_ReadOnlyMode)
				{
					m_ConnectionString += "Mode=Read;";
				}
			}

			// SQL Server with catalog Sales, source (local) and no credentials yields
			// Provider=sqloledb;Initial Catalog=Sales;Data Source=(local);Integrated
			// Security=SSPI. Read-only Oracle with user u1, password p1 and source ORCL yields
			// Provider=msdaora;Mode=Read;Data Source=ORCL;User Id=u1;Password=p1;.
			m_ConnectionString = m_ConnectionString + "Data Source=" + strDataSource + ";";

			if(!string.IsNullOrEmpty(strUserId))
			{
				m_ConnectionString = m_ConnectionString + "User Id=" + strUserId + ";";
			}

			if(!string.IsNullOrEmpty(strPassword))
			{
				m_ConnectionString = m_ConnectionString + "Password=" + strPassword + ";";
			}

			// SSPI is added only when both credentials are blank. A user id alone, or a password
			// alone, is written without it.
			if(string.IsNullOrEmpty(strUserId) & string.IsNullOrEmpty(strPassword) )
			{
				m_ConnectionString += "Integrated Security=SSPI";
			}

			// For Access with KeepAccessFileMode and no credentials, the whole string is replaced
			// by the trimmed file path, so no provider or mode is kept.
			if( m_KeepAccessFileMode  & rbAccess.Checked)
			{
				if( (string.IsNullOrEmpty(strUserId) & string.IsNullOrEmpty(strPassword) ))
				{
					m_ConnectionString = strDataSource;
				}
			}
		}

	#endregion Methods

	#region Localization

		public void Translate(System.Collections.Hashtable languageTokens)
		{
			// A null table becomes an empty case-insensitive one, so every text falls back to its
			// default. A supplied table keeps its own key comparison.
			_languageTokens = languageTokens ?? new System.Collections.Hashtable(StringComparer.InvariantCultureIgnoreCase);
			this.Text = _LNG("formConnStringWizard_text", "ConnectionString Wizard");
			this.chkReadOnly.Text = _LNG("formConnStringWizard_chkReadOnly", "Read Only");
			this.lblPassword.Text = _LNG("formConnStringWizard_lblPassword", "Password");
			this.lblUserId.Text = _LNG("formConnStringWizard_lblUserId", "User Id");
			this.lblInitialCatalog.Text = _LNG("formConnStringWizard_lblInitialCatalog", "Initial Catalog");
			this.lblDataSource.Text = _LNG("formConnStringWizard_lblDataSource", "Data Source");
			this.rbAccess.Text = _LNG("formConnStringWizard_rbAccess", "MS Access");
			this.rbMySQL.Text = _LNG("formConnStringWizard_rbMySQL", "MySQL");
			this.rbOracle.Text = _LNG("formConnStringWizard_rbOracle", "Oracle");
			this.rbSQLServer.Text = _LNG("formConnStringWizard_rbSQLServer", "SQL Server");
			this.cmdCancel.Text = _LNG("cmn_cancel", "Cancel");
			this.cmdOk.Text = _LNG("cmn_ok", "Ok");
		}

		private string _LNG(string token, string defvalue)
		{
			// Before Translate runs, or when a token is missing, the built-in default text is
			// returned. A stored value that is not a string throws on the cast.
			if (_languageTokens == null) return defvalue;
			if (_languageTokens.ContainsKey(token)) {
				return (string)_languageTokens[token];
			}
			return defvalue;
		}

	#endregion Localization
	}
}
