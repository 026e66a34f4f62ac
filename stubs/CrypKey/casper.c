/* Stand-in for the Casper registration wizard library casper.dll that LockView (020,
 * modCrypKey.vb) calls through Declare (P/Invoke): libcasper.so, mapped by LockView.exe.config
 * (dllmap). The licence stays in force: the wizard never registers anything; CasperWizard3
 * always answers with an error and hands back no site key.
 * Build: gcc -shared -fPIC -o libcasper.so casper.c */

void CasperSetPersonalRequiredBits(void *bits) { }

int CasperWizard3(int windowHandle, void *purchase, void *options, int allowAutoEmail, int allowManualEmail)
{
    return -1;
}

void CasperClearProducts(void) { }

void CasperAddProduct(const char *siteCode, const char *productCode, const char *description, const char *price) { }

int CasperSetStrings(int size, void *strings) { return 0; }

void CasperSetFieldDefaults(void *defaults) { }

int CasperSetInputItems(void *i1, void *i2, void *i3, void *i4, void *i5, void *i6, void *i7, void *i8, void *i9, void *i10)
{
    return 0;
}
