/* Stand-in for imm32.dll (ImeForm switches a full-width Chinese IME to half-width): no IME here. */
void *ImmGetContext(void *hWnd) { return 0; }
int ImmGetOpenStatus(void *hIMC) { return 0; }
int ImmSetOpenStatus(void *hIMC, int bOpen) { return 0; }
int ImmGetConversionStatus(void *hIMC, int *pConversion, int *pSentence) { return 0; }
int ImmSimulateHotKey(void *hWnd, int iHotKey) { return 0; }
