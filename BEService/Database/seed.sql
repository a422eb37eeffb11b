-- What a fresh install needs (T-SQL). Run once by the SQL Server stand-in after schema.sql.
-- The admin signs in as admin / admin; the password is stored as DataProtection.Encrypt("admin")
-- under the DataProtectionKey of Web.config.
INSERT INTO Users (UserName, Password, Email, CreatedDate) VALUES ('admin', 'srxO44H+mdQm5fnP6pVqsg==', 'admin@mailer.example', GETDATE());
GO
INSERT INTO Controls (Name) VALUES ('Security');
GO
INSERT INTO Controls (Name) VALUES ('WebMailer');
GO
INSERT INTO UserRights (UserID, ControlID) VALUES (1, 1);
GO
INSERT INTO UserRights (UserID, ControlID) VALUES (1, 2);
GO
INSERT INTO Roles (Name) VALUES ('Administrators');
GO
INSERT INTO RolesRights (RoleID, ControlID) VALUES (1, 1);
GO
INSERT INTO RolesRights (RoleID, ControlID) VALUES (1, 2);
GO
INSERT INTO UserRoles (RoleID, UserID) VALUES (1, 1);
GO
INSERT INTO Language (Name) VALUES ('En');
GO
INSERT INTO Language (Name) VALUES ('Ar');
GO
INSERT INTO Country (Name) VALUES ('Egypt');
GO
INSERT INTO Country (Name) VALUES ('Jordan');
GO
INSERT INTO Country (Name) VALUES ('United Kingdom');
GO
INSERT INTO Country (Name) VALUES ('United States');
GO
INSERT INTO VELVIRA_AutoRespond (Type, RespondFrom, DisplayName, RespondSubject, RespondPersonalize, Title, FirstName, Greeting, RespondBody, fullAttach)
VALUES ('En', 'info@mailer.example', 'VELVIRA', 'Welcome to our newsletter', 'Yes', 'Yes', 'Yes', 'Dear', '<p>Thank you for subscribing to our newsletter.</p>', '');
GO
INSERT INTO VELVIRA_AutoRespond (Type, RespondFrom, DisplayName, RespondSubject, RespondPersonalize, Title, FirstName, Greeting, RespondBody, fullAttach)
VALUES ('EnThanks', 'info@mailer.example', 'VELVIRA', 'Thank you', 'No', 'No', 'No', '', 'Thank you, your details have been received.', '');
GO
INSERT INTO VELVIRA_AutoRespond (Type, RespondFrom, DisplayName, RespondSubject, RespondPersonalize, Title, FirstName, Greeting, RespondBody, fullAttach)
VALUES ('Ar', 'info@mailer.example', N'فيلفيرا', N'مرحبا بك في نشرتنا', 'Yes', 'Yes', 'Yes', N'عزيزي', N'<p>شكرا لاشتراكك في نشرتنا.</p>', '');
GO
INSERT INTO VELVIRA_AutoRespond (Type, RespondFrom, DisplayName, RespondSubject, RespondPersonalize, Title, FirstName, Greeting, RespondBody, fullAttach)
VALUES ('ArThanks', 'info@mailer.example', N'فيلفيرا', N'شكرا', 'No', 'No', 'No', '', N'شكرا، لقد استلمنا بياناتك.', '');
GO
INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES ('News', 1, 'Yes');
GO
INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES ('Offers', 1, 'Yes');
GO
INSERT INTO VELVIRA_Categories (CategoryName, Language_ID, Active) VALUES (N'أخبار', 2, 'Yes');
GO
