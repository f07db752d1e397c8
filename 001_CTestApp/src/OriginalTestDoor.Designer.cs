namespace CTestApp
{
    partial class OriginalTestDoor
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnSignIntoPaxtonAsOperator = new System.Windows.Forms.Button();
            this.btnGetDoors = new System.Windows.Forms.Button();
            this.btnGetUsers = new System.Windows.Forms.Button();
            this.btnOpenDoor = new System.Windows.Forms.Button();
            this.btnAddUser = new System.Windows.Forms.Button();
            this.btnAddCardToUser = new System.Windows.Forms.Button();
            this.btnRemoveCardFromUser = new System.Windows.Forms.Button();
            this.btnRemoveUser = new System.Windows.Forms.Button();
            this.btnGetAccessLevelPermissions = new System.Windows.Forms.Button();
            this.txtUserId = new System.Windows.Forms.TextBox();
            this.txtCardNo = new System.Windows.Forms.TextBox();
            this.txtUserIdForAddingToken = new System.Windows.Forms.TextBox();
            this.btnGetAllDepartments = new System.Windows.Forms.Button();
            this.btnCardTypes = new System.Windows.Forms.Button();
            this.txtRemoveCardNo = new System.Windows.Forms.TextBox();
            this.btnGetUserByPaxtonID = new System.Windows.Forms.Button();
            this.txtPaxtonID = new System.Windows.Forms.TextBox();
            this.btnAdvancedPermissionsForUserID = new System.Windows.Forms.Button();
            this.txtAdvancedPermissions = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.txtNorletraID2 = new System.Windows.Forms.TextBox();
            this.btnImportNorletraStaff = new System.Windows.Forms.Button();
            this.btnCloseDoor = new System.Windows.Forms.Button();
            this.btnAddVisitor = new System.Windows.Forms.Button();
            this.txtEventLog = new System.Windows.Forms.RichTextBox();
            this.btnClear = new System.Windows.Forms.Button();
            this.txtDoorNumber = new System.Windows.Forms.TextBox();
            this.btnTest = new System.Windows.Forms.Button();
            this.lookUpEditAccessLevels = new DevExpress.XtraEditors.LookUpEdit();
            this.lookUpEditDepartments = new DevExpress.XtraEditors.LookUpEdit();
            this.txtServerName = new System.Windows.Forms.TextBox();
            this.txtPort = new System.Windows.Forms.TextBox();
            this.txtUsername = new System.Windows.Forms.TextBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this.lookUpEditAccessLevels.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lookUpEditDepartments.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // btnSignIntoPaxtonAsOperator
            // 
            this.btnSignIntoPaxtonAsOperator.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
            this.btnSignIntoPaxtonAsOperator.Location = new System.Drawing.Point(12, 12);
            this.btnSignIntoPaxtonAsOperator.Name = "btnSignIntoPaxtonAsOperator";
            this.btnSignIntoPaxtonAsOperator.Size = new System.Drawing.Size(318, 158);
            this.btnSignIntoPaxtonAsOperator.TabIndex = 0;
            this.btnSignIntoPaxtonAsOperator.Text = "Sign Into Paxton As Operator (System Engineer Level)";
            this.btnSignIntoPaxtonAsOperator.UseVisualStyleBackColor = false;
            this.btnSignIntoPaxtonAsOperator.Click += new System.EventHandler(this.btnSignIntoPaxtonAsOperator_Click);
            // 
            // btnGetDoors
            // 
            this.btnGetDoors.BackColor = System.Drawing.Color.FromArgb(192, 255, 255);
            this.btnGetDoors.Location = new System.Drawing.Point(12, 176);
            this.btnGetDoors.Name = "btnGetDoors";
            this.btnGetDoors.Size = new System.Drawing.Size(156, 76);
            this.btnGetDoors.TabIndex = 1;
            this.btnGetDoors.Text = "Get List Of All Doors";
            this.btnGetDoors.UseVisualStyleBackColor = false;
            this.btnGetDoors.Click += new System.EventHandler(this.btnGetDoors_Click);
            // 
            // btnGetUsers
            // 
            this.btnGetUsers.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnGetUsers.Location = new System.Drawing.Point(174, 176);
            this.btnGetUsers.Name = "btnGetUsers";
            this.btnGetUsers.Size = new System.Drawing.Size(156, 76);
            this.btnGetUsers.TabIndex = 2;
            this.btnGetUsers.Text = "Get List Of All Users";
            this.btnGetUsers.UseVisualStyleBackColor = false;
            this.btnGetUsers.Click += new System.EventHandler(this.btnGetUsers_Click);
            // 
            // btnOpenDoor
            // 
            this.btnOpenDoor.BackColor = System.Drawing.Color.FromArgb(192, 255, 255);
            this.btnOpenDoor.Location = new System.Drawing.Point(12, 258);
            this.btnOpenDoor.Name = "btnOpenDoor";
            this.btnOpenDoor.Size = new System.Drawing.Size(156, 76);
            this.btnOpenDoor.TabIndex = 3;
            this.btnOpenDoor.Text = "Open Door";
            this.btnOpenDoor.UseVisualStyleBackColor = false;
            this.btnOpenDoor.Click += new System.EventHandler(this.btnOpenDoor_Click);
            // 
            // btnAddUser
            // 
            this.btnAddUser.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnAddUser.Location = new System.Drawing.Point(174, 366);
            this.btnAddUser.Name = "btnAddUser";
            this.btnAddUser.Size = new System.Drawing.Size(156, 76);
            this.btnAddUser.TabIndex = 4;
            this.btnAddUser.Text = "Add New User To Paxton\r\n(name: NorleTra UtilityTest)";
            this.btnAddUser.UseVisualStyleBackColor = false;
            this.btnAddUser.Click += new System.EventHandler(this.btnAddUser_Click);
            // 
            // btnAddCardToUser
            // 
            this.btnAddCardToUser.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnAddCardToUser.Location = new System.Drawing.Point(174, 556);
            this.btnAddCardToUser.Name = "btnAddCardToUser";
            this.btnAddCardToUser.Size = new System.Drawing.Size(156, 76);
            this.btnAddCardToUser.TabIndex = 5;
            this.btnAddCardToUser.Text = "Add Card/Token To User";
            this.btnAddCardToUser.UseVisualStyleBackColor = false;
            this.btnAddCardToUser.Click += new System.EventHandler(this.btnAddCardToUser_Click);
            // 
            // btnRemoveCardFromUser
            // 
            this.btnRemoveCardFromUser.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnRemoveCardFromUser.Location = new System.Drawing.Point(174, 664);
            this.btnRemoveCardFromUser.Name = "btnRemoveCardFromUser";
            this.btnRemoveCardFromUser.Size = new System.Drawing.Size(156, 76);
            this.btnRemoveCardFromUser.TabIndex = 6;
            this.btnRemoveCardFromUser.Text = "Remove Card/Token From User";
            this.btnRemoveCardFromUser.UseVisualStyleBackColor = false;
            this.btnRemoveCardFromUser.Click += new System.EventHandler(this.btnRemoveCardFromUser_Click);
            // 
            // btnRemoveUser
            // 
            this.btnRemoveUser.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnRemoveUser.Location = new System.Drawing.Point(174, 448);
            this.btnRemoveUser.Name = "btnRemoveUser";
            this.btnRemoveUser.Size = new System.Drawing.Size(156, 76);
            this.btnRemoveUser.TabIndex = 7;
            this.btnRemoveUser.Text = "Remove User From Paxton";
            this.btnRemoveUser.UseVisualStyleBackColor = false;
            this.btnRemoveUser.Click += new System.EventHandler(this.btnRemoveUser_Click);
            // 
            // btnGetAccessLevelPermissions
            // 
            this.btnGetAccessLevelPermissions.BackColor = System.Drawing.Color.FromArgb(255, 222, 255);
            this.btnGetAccessLevelPermissions.Location = new System.Drawing.Point(336, 176);
            this.btnGetAccessLevelPermissions.Name = "btnGetAccessLevelPermissions";
            this.btnGetAccessLevelPermissions.Size = new System.Drawing.Size(156, 76);
            this.btnGetAccessLevelPermissions.TabIndex = 10;
            this.btnGetAccessLevelPermissions.Text = "Get List Of All Access Level Permissions";
            this.btnGetAccessLevelPermissions.UseVisualStyleBackColor = false;
            this.btnGetAccessLevelPermissions.Click += new System.EventHandler(this.btnGetAccessLevelPermissions_Click);
            // 
            // txtUserId
            // 
            this.txtUserId.Location = new System.Drawing.Point(216, 530);
            this.txtUserId.Name = "txtUserId";
            this.txtUserId.Size = new System.Drawing.Size(77, 20);
            this.txtUserId.TabIndex = 11;
            this.txtUserId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtCardNo
            // 
            this.txtCardNo.Location = new System.Drawing.Point(174, 638);
            this.txtCardNo.Name = "txtCardNo";
            this.txtCardNo.Size = new System.Drawing.Size(72, 20);
            this.txtCardNo.TabIndex = 12;
            this.txtCardNo.Text = "12345678";
            this.txtCardNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtUserIdForAddingToken
            // 
            this.txtUserIdForAddingToken.Location = new System.Drawing.Point(258, 638);
            this.txtUserIdForAddingToken.Name = "txtUserIdForAddingToken";
            this.txtUserIdForAddingToken.Size = new System.Drawing.Size(72, 20);
            this.txtUserIdForAddingToken.TabIndex = 13;
            this.txtUserIdForAddingToken.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnGetAllDepartments
            // 
            this.btnGetAllDepartments.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.btnGetAllDepartments.Location = new System.Drawing.Point(498, 176);
            this.btnGetAllDepartments.Name = "btnGetAllDepartments";
            this.btnGetAllDepartments.Size = new System.Drawing.Size(156, 76);
            this.btnGetAllDepartments.TabIndex = 14;
            this.btnGetAllDepartments.Text = "Get List Of All Departments";
            this.btnGetAllDepartments.UseVisualStyleBackColor = false;
            this.btnGetAllDepartments.Click += new System.EventHandler(this.btnGetAllDepartments_Click);
            // 
            // btnCardTypes
            // 
            this.btnCardTypes.BackColor = System.Drawing.Color.FromArgb(255, 232, 232);
            this.btnCardTypes.Location = new System.Drawing.Point(660, 176);
            this.btnCardTypes.Name = "btnCardTypes";
            this.btnCardTypes.Size = new System.Drawing.Size(156, 76);
            this.btnCardTypes.TabIndex = 15;
            this.btnCardTypes.Text = "Get List Of All Card Types";
            this.btnCardTypes.UseVisualStyleBackColor = false;
            this.btnCardTypes.Click += new System.EventHandler(this.btnCardTypes_Click);
            // 
            // txtRemoveCardNo
            // 
            this.txtRemoveCardNo.Location = new System.Drawing.Point(216, 746);
            this.txtRemoveCardNo.Name = "txtRemoveCardNo";
            this.txtRemoveCardNo.Size = new System.Drawing.Size(77, 20);
            this.txtRemoveCardNo.TabIndex = 16;
            this.txtRemoveCardNo.Text = "12345678";
            this.txtRemoveCardNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnGetUserByPaxtonID
            // 
            this.btnGetUserByPaxtonID.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnGetUserByPaxtonID.Location = new System.Drawing.Point(174, 258);
            this.btnGetUserByPaxtonID.Name = "btnGetUserByPaxtonID";
            this.btnGetUserByPaxtonID.Size = new System.Drawing.Size(156, 76);
            this.btnGetUserByPaxtonID.TabIndex = 18;
            this.btnGetUserByPaxtonID.Text = "Get User By Paxton ID";
            this.btnGetUserByPaxtonID.UseVisualStyleBackColor = false;
            this.btnGetUserByPaxtonID.Click += new System.EventHandler(this.btnGetUserByPaxtonID_Click);
            // 
            // txtPaxtonID
            // 
            this.txtPaxtonID.Location = new System.Drawing.Point(216, 340);
            this.txtPaxtonID.Name = "txtPaxtonID";
            this.txtPaxtonID.Size = new System.Drawing.Size(77, 20);
            this.txtPaxtonID.TabIndex = 19;
            this.txtPaxtonID.Text = "25";
            this.txtPaxtonID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnAdvancedPermissionsForUserID
            // 
            this.btnAdvancedPermissionsForUserID.BackColor = System.Drawing.Color.FromArgb(255, 222, 255);
            this.btnAdvancedPermissionsForUserID.Location = new System.Drawing.Point(336, 258);
            this.btnAdvancedPermissionsForUserID.Name = "btnAdvancedPermissionsForUserID";
            this.btnAdvancedPermissionsForUserID.Size = new System.Drawing.Size(156, 76);
            this.btnAdvancedPermissionsForUserID.TabIndex = 23;
            this.btnAdvancedPermissionsForUserID.Text = "Get Advanced Permissions For User ID";
            this.btnAdvancedPermissionsForUserID.UseVisualStyleBackColor = false;
            this.btnAdvancedPermissionsForUserID.Click += new System.EventHandler(this.btnAdvancedPermissionsForUserID_Click);
            // 
            // txtAdvancedPermissions
            // 
            this.txtAdvancedPermissions.Location = new System.Drawing.Point(376, 340);
            this.txtAdvancedPermissions.Name = "txtAdvancedPermissions";
            this.txtAdvancedPermissions.Size = new System.Drawing.Size(77, 20);
            this.txtAdvancedPermissions.TabIndex = 24;
            this.txtAdvancedPermissions.Text = "25";
            this.txtAdvancedPermissions.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Enabled = false;
            this.label2.Location = new System.Drawing.Point(1055, 268);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(265, 13);
            this.label2.TabIndex = 26;
            this.label2.Text = "Norletra Sign In (match Paxton Guid to Inv New Table)";
            // 
            // txtNorletraID2
            // 
            this.txtNorletraID2.Enabled = false;
            this.txtNorletraID2.Font = new System.Drawing.Font("Microsoft Sans Serif", 32F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtNorletraID2.Location = new System.Drawing.Point(1058, 284);
            this.txtNorletraID2.Name = "txtNorletraID2";
            this.txtNorletraID2.Size = new System.Drawing.Size(262, 56);
            this.txtNorletraID2.TabIndex = 25;
            this.txtNorletraID2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtNorletraID2_KeyPress);
            // 
            // btnImportNorletraStaff
            // 
            this.btnImportNorletraStaff.BackColor = System.Drawing.Color.FromArgb(255, 224, 192);
            this.btnImportNorletraStaff.Location = new System.Drawing.Point(1058, 94);
            this.btnImportNorletraStaff.Name = "btnImportNorletraStaff";
            this.btnImportNorletraStaff.Size = new System.Drawing.Size(156, 76);
            this.btnImportNorletraStaff.TabIndex = 27;
            this.btnImportNorletraStaff.Text = "Import Norletra Staff Into Paxton (using Norletra Paxton Field Method)";
            this.btnImportNorletraStaff.UseVisualStyleBackColor = false;
            this.btnImportNorletraStaff.Click += new System.EventHandler(this.btnImportNorletraStaff_Click);
            // 
            // btnCloseDoor
            // 
            this.btnCloseDoor.BackColor = System.Drawing.Color.FromArgb(192, 255, 255);
            this.btnCloseDoor.Location = new System.Drawing.Point(12, 366);
            this.btnCloseDoor.Name = "btnCloseDoor";
            this.btnCloseDoor.Size = new System.Drawing.Size(156, 76);
            this.btnCloseDoor.TabIndex = 28;
            this.btnCloseDoor.Text = "Close Door";
            this.btnCloseDoor.UseVisualStyleBackColor = false;
            this.btnCloseDoor.Click += new System.EventHandler(this.btnCloseDoor_Click);
            // 
            // btnAddVisitor
            // 
            this.btnAddVisitor.BackColor = System.Drawing.Color.FromArgb(255, 224, 192);
            this.btnAddVisitor.Enabled = false;
            this.btnAddVisitor.Location = new System.Drawing.Point(1058, 176);
            this.btnAddVisitor.Name = "btnAddVisitor";
            this.btnAddVisitor.Size = new System.Drawing.Size(156, 76);
            this.btnAddVisitor.TabIndex = 32;
            this.btnAddVisitor.Text = "Add Visitor - Pat Example";
            this.btnAddVisitor.UseVisualStyleBackColor = false;
            this.btnAddVisitor.Click += new System.EventHandler(this.btnAddVisitor_Click);
            // 
            // txtEventLog
            // 
            this.txtEventLog.Location = new System.Drawing.Point(498, 346);
            this.txtEventLog.Name = "txtEventLog";
            this.txtEventLog.Size = new System.Drawing.Size(1109, 420);
            this.txtEventLog.TabIndex = 33;
            this.txtEventLog.Text = "";
            // 
            // btnClear
            // 
            this.btnClear.BackColor = System.Drawing.Color.FromArgb(255, 224, 192);
            this.btnClear.Location = new System.Drawing.Point(1451, 264);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new System.Drawing.Size(156, 76);
            this.btnClear.TabIndex = 34;
            this.btnClear.Text = "Clear Log";
            this.btnClear.UseVisualStyleBackColor = false;
            this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
            // 
            // txtDoorNumber
            // 
            this.txtDoorNumber.Location = new System.Drawing.Point(12, 340);
            this.txtDoorNumber.Name = "txtDoorNumber";
            this.txtDoorNumber.Size = new System.Drawing.Size(156, 20);
            this.txtDoorNumber.TabIndex = 35;
            this.txtDoorNumber.Text = "2244089";
            this.txtDoorNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnTest
            // 
            this.btnTest.BackColor = System.Drawing.Color.FromArgb(232, 232, 255);
            this.btnTest.Location = new System.Drawing.Point(713, 12);
            this.btnTest.Name = "btnTest";
            this.btnTest.Size = new System.Drawing.Size(156, 76);
            this.btnTest.TabIndex = 36;
            this.btnTest.Text = "Test Only";
            this.btnTest.UseVisualStyleBackColor = false;
            this.btnTest.Click += new System.EventHandler(this.btnTest_Click);
            // 
            // lookUpEditAccessLevels
            // 
            this.lookUpEditAccessLevels.Location = new System.Drawing.Point(1220, 150);
            this.lookUpEditAccessLevels.Name = "lookUpEditAccessLevels";
            this.lookUpEditAccessLevels.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.lookUpEditAccessLevels.Size = new System.Drawing.Size(156, 20);
            this.lookUpEditAccessLevels.TabIndex = 30;
            // 
            // lookUpEditDepartments
            // 
            this.lookUpEditDepartments.Location = new System.Drawing.Point(1220, 176);
            this.lookUpEditDepartments.Name = "lookUpEditDepartments";
            this.lookUpEditDepartments.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.lookUpEditDepartments.Size = new System.Drawing.Size(156, 20);
            this.lookUpEditDepartments.TabIndex = 31;
            // 
            // txtServerName
            // 
            this.txtServerName.Location = new System.Drawing.Point(336, 42);
            this.txtServerName.Name = "txtServerName";
            this.txtServerName.Size = new System.Drawing.Size(156, 20);
            this.txtServerName.TabIndex = 37;
            this.txtServerName.Text = "Server Name / IP";
            this.txtServerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtPort
            // 
            this.txtPort.Location = new System.Drawing.Point(336, 68);
            this.txtPort.Name = "txtPort";
            this.txtPort.Size = new System.Drawing.Size(156, 20);
            this.txtPort.TabIndex = 38;
            this.txtPort.Text = "8025";
            this.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtUsername
            // 
            this.txtUsername.Location = new System.Drawing.Point(336, 94);
            this.txtUsername.Name = "txtUsername";
            this.txtUsername.Size = new System.Drawing.Size(156, 20);
            this.txtUsername.TabIndex = 39;
            this.txtUsername.Text = "Username";
            this.txtUsername.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtPassword
            // 
            this.txtPassword.Location = new System.Drawing.Point(336, 120);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(156, 20);
            this.txtPassword.TabIndex = 40;
            this.txtPassword.Text = "Password";
            this.txtPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtPassword.UseSystemPasswordChar = true;
            // 
            // OriginalTestDoor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1619, 779);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.txtUsername);
            this.Controls.Add(this.txtPort);
            this.Controls.Add(this.txtServerName);
            this.Controls.Add(this.btnTest);
            this.Controls.Add(this.txtDoorNumber);
            this.Controls.Add(this.btnClear);
            this.Controls.Add(this.txtEventLog);
            this.Controls.Add(this.btnAddVisitor);
            this.Controls.Add(this.lookUpEditDepartments);
            this.Controls.Add(this.lookUpEditAccessLevels);
            this.Controls.Add(this.btnCloseDoor);
            this.Controls.Add(this.btnImportNorletraStaff);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.txtNorletraID2);
            this.Controls.Add(this.txtAdvancedPermissions);
            this.Controls.Add(this.btnAdvancedPermissionsForUserID);
            this.Controls.Add(this.txtPaxtonID);
            this.Controls.Add(this.btnGetUserByPaxtonID);
            this.Controls.Add(this.txtRemoveCardNo);
            this.Controls.Add(this.btnCardTypes);
            this.Controls.Add(this.btnGetAllDepartments);
            this.Controls.Add(this.txtUserIdForAddingToken);
            this.Controls.Add(this.txtCardNo);
            this.Controls.Add(this.txtUserId);
            this.Controls.Add(this.btnGetAccessLevelPermissions);
            this.Controls.Add(this.btnRemoveUser);
            this.Controls.Add(this.btnRemoveCardFromUser);
            this.Controls.Add(this.btnAddCardToUser);
            this.Controls.Add(this.btnAddUser);
            this.Controls.Add(this.btnOpenDoor);
            this.Controls.Add(this.btnGetUsers);
            this.Controls.Add(this.btnGetDoors);
            this.Controls.Add(this.btnSignIntoPaxtonAsOperator);
            this.Name = "OriginalTestDoor";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Paxton";
            ((System.ComponentModel.ISupportInitialize)(this.lookUpEditAccessLevels.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lookUpEditDepartments.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnSignIntoPaxtonAsOperator;
        private System.Windows.Forms.Button btnGetDoors;
        private System.Windows.Forms.Button btnGetUsers;
        private System.Windows.Forms.Button btnOpenDoor;
        private System.Windows.Forms.Button btnAddUser;
        private System.Windows.Forms.Button btnAddCardToUser;
        private System.Windows.Forms.Button btnRemoveCardFromUser;
        private System.Windows.Forms.Button btnRemoveUser;
        private System.Windows.Forms.Button btnGetAccessLevelPermissions;
        private System.Windows.Forms.TextBox txtUserId;
        private System.Windows.Forms.TextBox txtCardNo;
        private System.Windows.Forms.TextBox txtUserIdForAddingToken;
        private System.Windows.Forms.Button btnGetAllDepartments;
        private System.Windows.Forms.Button btnCardTypes;
        private System.Windows.Forms.TextBox txtRemoveCardNo;
        private System.Windows.Forms.Button btnGetUserByPaxtonID;
        private System.Windows.Forms.TextBox txtPaxtonID;
        private System.Windows.Forms.Button btnAdvancedPermissionsForUserID;
        private System.Windows.Forms.TextBox txtAdvancedPermissions;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox txtNorletraID2;
        private System.Windows.Forms.Button btnImportNorletraStaff;
        private System.Windows.Forms.Button btnCloseDoor;
        private System.Windows.Forms.Button btnAddVisitor;
        private System.Windows.Forms.RichTextBox txtEventLog;
        private System.Windows.Forms.Button btnClear;
        private System.Windows.Forms.TextBox txtDoorNumber;
        private System.Windows.Forms.Button btnTest;
        private DevExpress.XtraEditors.LookUpEdit lookUpEditAccessLevels;
        private DevExpress.XtraEditors.LookUpEdit lookUpEditDepartments;
        private System.Windows.Forms.TextBox txtServerName;
        private System.Windows.Forms.TextBox txtPort;
        private System.Windows.Forms.TextBox txtUsername;
        private System.Windows.Forms.TextBox txtPassword;
    }
}
