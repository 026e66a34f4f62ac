/* Stand-in for the CrypKey licensing library crp32dll.dll that LockView (020, modCrypKey.vb) calls
 * through Declare (P/Invoke), so it is a native library: libcrp32dll.so, mapped by LockView.exe.config
 * (dllmap). It is a licence check and stays in force: it holds no licence, no key and no trial,
 * and ALWAYS refuses. InitCrypkey succeeds (the library is there), GetAuthorization2 answers -4
 * ("not registered"), and every call that could register, start a trial or give a site code fails.
 * Build: gcc -shared -fPIC -o libcrp32dll.so crp32dll.c */

#define REFUSED (-1)
#define NOT_REGISTERED (-4)

int InitCrypkey(const char *filepath, const char *masterKey, const char *userKey, int floppy, int checktime)
{
    return 0;
}

int GetAuthorization2(int decrement) { return NOT_REGISTERED; }

int CKChallenge32(int random1, int random2) { return 0; }

int ReadyToTryDays(int oplevel, int numdays, int version, int copies) { return REFUSED; }

int GetRestrictionInfo(int *authopt, int *startDate, int *numAllowed, int *numUsed) { return REFUSED; }

int GetSiteCode(char *siteCode) { return REFUSED; }

int SaveSiteKey(const char *siteKey) { return REFUSED; }

int GetLevel(int definedOptions) { return 0; }

int GetOption(int definedOptions, int optionNum) { return 0; }

int ExplainErr2(int functionCode, int errCode, char *text) { return 0; }

int EndCrypkey(void) { return 0; }

int KillLicense(const char *confirmCode) { return REFUSED; }
