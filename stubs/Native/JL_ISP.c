/* Stand-in for JL_ISP.dll, the SMS gateway client that 012 SystemShare.SendMessage calls. There is
 * no network here: JL_HTTPLogin checks its arguments and opens a session, JL_SendMsg appends the
 * message to JL_ISP_Sent.txt in the current folder, JL_ModifyPassword changes the session's password.
 * Errors are the negative codes SendMessage.PMessage turns into messages. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct { char sUser[64]; char sPassword[64]; } Session;

int JL_HTTPLogin(const char *strHost, int nPort, const char *strUserId, const char *strPassword,
                 const char *strRegCode, void **pHandle)
{
    Session *s;
    if (!strHost || !*strHost || nPort <= 0)
        return -1;
    if (!strUserId || !*strUserId)
        return -2;
    if (!strPassword || !*strPassword)
        return -3;
    s = calloc(1, sizeof(Session));
    strncpy(s->sUser, strUserId, sizeof(s->sUser) - 1);
    strncpy(s->sPassword, strPassword, sizeof(s->sPassword) - 1);
    *pHandle = s;
    return 0;
}

int JL_ModifyPassword(void *pHandle, const char *strNewPassword)
{
    if (!pHandle)
        return -4;
    if (!strNewPassword || !*strNewPassword)
        return -3;
    strncpy(((Session *)pHandle)->sPassword, strNewPassword, sizeof(((Session *)pHandle)->sPassword) - 1);
    return 0;
}

int JL_SendMsg(void *pHandle, const char *strFromPhone, const char *strToPhone, const char *strContent,
               const char *strSendTime)
{
    FILE *f;
    if (!pHandle)
        return -4;
    if (!strToPhone || !*strToPhone)
        return -5;
    if (!strContent || !*strContent)
        return -6;
    f = fopen("JL_ISP_Sent.txt", "a");
    if (!f)
        return -7;
    fprintf(f, "%s\t%s\t%s\t%s\t%s\n", ((Session *)pHandle)->sUser, strFromPhone ? strFromPhone : "",
            strToPhone, strSendTime ? strSendTime : "", strContent);
    fclose(f);
    return 0;
}
