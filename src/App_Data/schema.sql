-- Site 0 is "Internal", which the page adds itself; this table holds the other sites.
CREATE TABLE IF NOT EXISTS SiteLocations (SiteID serial PRIMARY KEY, SiteLocation text NOT NULL);
CREATE TABLE IF NOT EXISTS UserAccounts (UserID text PRIMARY KEY, FirstName text NOT NULL, Surname text NOT NULL, SiteID int NOT NULL DEFAULT 0, Enabled boolean NOT NULL DEFAULT true, UserCultureInfo text NOT NULL DEFAULT '');
CREATE TABLE IF NOT EXISTS SecurityGroups (SecurityGroupID serial PRIMARY KEY, SecurityGroupName text NOT NULL, ADSecurityGroup boolean NOT NULL DEFAULT false, SiteID int NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS SecurityAdminRoles (UserID text NOT NULL, RoleName text NOT NULL, PRIMARY KEY (UserID, RoleName));
CREATE TABLE IF NOT EXISTS PrivilegedAccounts (PrivilegedAccountID serial PRIMARY KEY, Description text NOT NULL);
-- SecurityGroupID 0 with UserID '0' is every user and group; a user has SecurityGroupID 0, a group UserID ''.
CREATE TABLE IF NOT EXISTS PrivilegedAccountPermissions (PermissionID serial PRIMARY KEY, PrivilegedAccountID int NOT NULL, SecurityGroupID int NOT NULL, UserID text NOT NULL, ExpiryDateTime timestamp, ModifiedBy text NOT NULL, ModifiedDate timestamp NOT NULL DEFAULT now());
CREATE TABLE IF NOT EXISTS Auditing (AuditID serial PRIMARY KEY, DateTime timestamp NOT NULL DEFAULT now(), UserID text NOT NULL, Activity text NOT NULL, Description text NOT NULL);
