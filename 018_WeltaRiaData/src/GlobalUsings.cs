// Mends the one cause of the files' short name User.clsUser (ZALDETIA.User, 105_ZALDETIAUser) in this assembly.
global using User = ZALDETIA.User;
