-- The least data with which a new user can use the page, loaded into an empty database only.
INSERT INTO UserAccounts (UserID, FirstName, Surname) SELECT 'admin', 'Security', 'Administrator' WHERE NOT EXISTS (SELECT 1 FROM UserAccounts);
INSERT INTO SecurityAdminRoles (UserID, RoleName) SELECT 'admin', 'PS Privileged Account Credentials' WHERE NOT EXISTS (SELECT 1 FROM SecurityAdminRoles);
INSERT INTO PrivilegedAccounts (Description) SELECT 'Domain Administrator' WHERE NOT EXISTS (SELECT 1 FROM PrivilegedAccounts);
