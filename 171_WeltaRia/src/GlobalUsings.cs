// The proxy settings class the splash hands to the user object lives in the autoloader library (as 105 names it).
global using clsProxySettings = ZALDETIA.AutoloaderLib.clsProxySettings;
