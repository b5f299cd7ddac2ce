/* Stand-in for the kernel32.dll functions 012 SystemShare declares (ImeForm, sysFunction); Mono maps
 * kernel32.dll into itself, so SystemShare.dll.config sends them here. Nothing of the machine changes. */
int SetProcessWorkingSetSize(void *hProcess, long long iMin, long long iMax) { return 1; }
int SetLocalTime(const void *pSystemTime) { return 0; }
int SetLocaleInfoA(int iLocale, int iLCType, const char *sData) { return 0; }
int GetSystemDefaultLCID(void) { return 2052; }
