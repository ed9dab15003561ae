-- 010: the users as a configured object and the processes of the sign-in service (010's LoginService and the
-- OpenID page AzureAuth, in the web assembly OBRIVIA.Web.dll), here because ConfigObjects and ConfigProcesses are
-- created by 012's files, which load after 010's. The object reads and writes the view UsersView (010_signin.sql);
-- a new user is created by the process NewUser, which also reads the form fields Password, SetPassword and
-- ConfirmPassword (not columns).

INSERT IGNORE INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId,
                                  KeyFields, InsertType, InsertProcessName)
  VALUES ('Users', 'Users', 1, NULL, 'User', 'UsersView', 'ApplicationServices', 'UserId', 'standard', NULL),
         ('User', 'User', 0, 'Users', NULL, 'UsersView', 'ApplicationServices', 'UserId', 'dllprocess', 'NewUser');

-- ProcessManager finds each method by class and name in OBRIVIA.Web.dll; it passes the entity, the ByRef helper and
-- the named parameters below.
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name, cpr_admin_only)
  VALUES ('NewUser', 'Create the user', 1, 'OBRIVIA.Web.dll', 'OBRIVIA.Authentication.LoginService', 'NewUser', 1),
         ('NewUserFromAAD', 'Create the user from the data of the sign-in provider', 1, 'OBRIVIA.Web.dll',
          'OBRIVIA.Authentication.LoginService', 'NewUserFromAAD', 0),
         ('UnlockUser', 'Unlock the user', 1, 'OBRIVIA.Web.dll', 'OBRIVIA.Authentication.LoginService', 'UnlockUser', 1),
         ('ChangePasswordAdmin', 'Set the password of the user', 1, 'OBRIVIA.Web.dll',
          'OBRIVIA.Authentication.LoginService', 'ChangePasswordAdmin', 1),
         ('ResendConfirmationToken', 'Send the confirmation mail again', 1, 'OBRIVIA.Web.dll',
          'OBRIVIA.Authentication.LoginService', 'ResendConfirmationToken', 1),
         ('ResendConfirmationTokens', 'Send the confirmation mail again to the unconfirmed users', 1, 'OBRIVIA.Web.dll',
          'OBRIVIA.Authentication.LoginService', 'ResendConfirmationTokens', 1),
         ('ChangePasswordProcess', 'Change my password', 1, 'OBRIVIA.Web.dll', 'OBRIVIA.Authentication.LoginService',
          'ChangePasswordProcess', 0),
         ('OpenIdLogOut', 'Sign out of the sign-in provider', 1, 'OBRIVIA.Web.dll', 'OBRIVIA.AzureAuth', 'LogOut', 0);

INSERT IGNORE INTO ConfigProcessParams (codigo, par_id, cpar_order, cpar_label, cpar_tp_id, cpar_hide, cpar_required)
  VALUES ('UnlockUser', 'UserId', 1, 'User', 'string', 1, 1),
         ('ChangePasswordAdmin', 'UserId', 1, 'User', 'string', 1, 1),
         ('ChangePasswordAdmin', 'NewPassword', 2, 'New password', 'string', 0, 1),
         ('ChangePasswordAdmin', 'RepeatPassword', 3, 'Repeat the new password', 'string', 0, 1),
         ('ChangePasswordProcess', 'LastPassword', 1, 'Current password', 'string', 0, 1),
         ('ChangePasswordProcess', 'NewPassword', 2, 'New password', 'string', 0, 1),
         ('ChangePasswordProcess', 'RepeatPassword', 3, 'Repeat the new password', 'string', 0, 1);

-- The processes the user object and its collection offer in their menus.
INSERT IGNORE INTO ConfigObjectProcesses (ObjectName, ProcessName, ProcessOrder)
  VALUES ('User', 'UnlockUser', 1),
         ('User', 'ChangePasswordAdmin', 2),
         ('User', 'ResendConfirmationToken', 3),
         ('Users', 'ResendConfirmationTokens', 1);
