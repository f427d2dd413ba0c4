// The credentials exchange that the main program's "using ZALDETIA.CommonLibrary.Credentials" names stands in
// ZALDETIA.AutoloaderLib.Credentials (124); the IPC marker and the credentials' UserInfo are those of the Autoloader's
// library, as the Autoloader and its updater use them (same names stand in ZALDETIA.CommonLibrary for other jobs).
global using ZALDETIA.AutoloaderLib.Credentials;
global using SupportIPCCredentials = ZALDETIA.AutoloaderLib.SupportIPCCredentialsAttribute;
global using UserInfo = ZALDETIA.AutoloaderLib.Credentials.UserInfo;
