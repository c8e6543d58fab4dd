' Builds the application's licence descriptor with the Licence library's fluent LicenceFactory. It
' sets the application name, user-level identification, demo days, run count, a registration
' server that cannot be changed, the embedded RSA public key and a password.
Imports Licence.Licencing

Public Class WeltaVexLicence
	Const APP_NAME As String = "WeltaVex_HUN"
	Const PUBLIC_KEY As String = "<?xml version=""1.0"" encoding=""utf-16""?> <RSAKeyValue> <Modulus>rOD1p1h6slY4ebKmK1fy+FYqEtPZ1inZ5zpUKKaAgddSdZzfYKE6KLFhrPBlctpx693F1Eza097QJcm7QkNZWr2wsHWT+nCmEgClYHr+dlFvgj/0k7GwmGWt/R2oT9UmaEPGut5ZWwpkCBiWnCxHryZnz6Ohkx10aKjyrfDvTi0=</Modulus> <Exponent>AQAB</Exponent> </RSAKeyValue>"

	Public Shared Function getLicence() As Licence.Licencing.Licence
		Return LicenceFactory.Create(
		).Application(APP_NAME).Version("1.1.0").Level(IdentificationLevel.[User]).DemoDays(45).Runs(
		-1).CanChangeServerAddress(
		False).RegisterServerAddress(
		"http://licence.example/Licence2/Service/Licence.asmx"
		).PublicKey(PUBLIC_KEY
		).Password(
		"<password>").Build()
	End Function


End Class
