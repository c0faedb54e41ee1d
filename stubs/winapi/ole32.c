/* Stands in for CoInitializeSecurity of ole32.dll (modS_DCOM.vb). There is no COM on this
 * machine: the process-wide security settings are taken once, as COM takes them, and a second
 * call gets RPC_E_TOO_LATE, the documented code for settings already made. */

#define S_OK 0
#define RPC_E_TOO_LATE ((int)0x80010119)

static int initialized;

int CoInitializeSecurity(void *pSecDesc, int cAuthSvc, void *asAuthSvc, void *pReserved1, int dwAuthnLevel,
                         int dwImpLevel, void *pAuthList, int dwCapabilities, void *pReserved3)
{
    if (initialized) return RPC_E_TOO_LATE;
    initialized = 1;
    return S_OK;
}
