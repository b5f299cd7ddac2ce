/* Stand-in for TSDLLDriver.dll, the native licence-dongle driver that 012 SystemShare calls
 * (sysFunction, RalraRixShow). No dongle is to be had here:
 * - PGetIntFromInt(x, 3) is the password coding of sysFunction.PSetPassNumber/PGetPassNumber: it
 *   maps a character code to another and back (applied twice it gives the character again).
 * - PGetMachineCode gives a non-zero machine code computed from its arguments.
 * - The licence calls (PJianchaMe, PJianchaMeS, PMobileClient and any other case of PGetIntFromInt)
 *   refuse, as with no dongle, so the programs run in their own trial mode. */

int PGetIntFromInt(int iRand, int iCase)
{
    if (iCase == 3)
        return iRand ^ 0x1F;
    return -1;
}

int PGetMachineCode(int iCode, int iCase)
{
    unsigned int u = (unsigned int)iCode * 2654435761u + (unsigned int)iCase * 40503u;
    return (int)(u % 99999999u) + 1;
}

int PJianchaMe(int iUnitID, int iRand, int *iUserCount, int *sPort)
{
    return -1;
}

int PJianchaMeS(int *iUnitID, int iRand)
{
    return -1;
}

int PMobileClient(int iUnitID, int iRegCode)
{
    return -1;
}
