/* Stand-in for the native licence library CATLMclr that part 030 (com.quavanex.catjsystem.catjsylm,
 * DSLUMjni and ComponentDB) calls through DllImport, and for the licence server behind it.
 * There is no licence server here: every licence request is refused (-1, with the reason given
 * by _getLastError), no transaction exists to check or release, and no licence key is held
 * (null licence array). The product catalogue calls answer null: the catalogue belongs to the
 * licence installation, which is not here (and Mono on Linux cannot marshal a non-null
 * SafeArray), so ComponentDB.init cannot load products. Nothing is ever authorized. */
#include <stdlib.h>
#include <string.h>

static const char *last_error = "no error";
static int made;

/* starts the licence client; answers the interface version DSLUMjni supports */
int _make(int traceOn, int hbPeriod) { (void)traceOn; (void)hbPeriod; made = 1; return 12345; }

int _unmake(void) { made = 0; return 1; }

/* a licence request: always refused */
int _request(int licence)
{
    (void)licence;
    last_error = made ? "licence refused: no licence server is available" : "licence refused: licence client not started";
    return -1;
}

/* no transaction was ever granted, so there is none to release or check */
int _release(int tranId) { (void)tranId; last_error = "no such licence transaction"; return 0; }
int _check(int tranId) { (void)tranId; last_error = "no such licence transaction"; return 0; }

/* malloc'ed copy: the caller's marshaller frees the returned string */
char *_getLastError(void) { return strdup(last_error); }

void *_getLicenseArray(void) { return NULL; }
void *FillStrArray(void) { return NULL; }
void *_getICPath(void) { return NULL; }
void *_getProdDescription(const char *icPath) { (void)icPath; return NULL; }
void *_getProdName(const char *icPath) { (void)icPath; return NULL; }
void *_getProdId(const char *icPath) { (void)icPath; return NULL; }
void *_loadPPrerequires(const char *icPath, const char *name) { (void)icPath; (void)name; return NULL; }
void *_loadPAuthorizes(const char *icPath, const char *name) { (void)icPath; (void)name; return NULL; }
void *_loadPFrameworks(const char *icPath, const char *name) { (void)icPath; (void)name; return NULL; }
void *_getFWAuthLevel(const char *icPath, const char *name) { (void)icPath; (void)name; return NULL; }
void *_loadPOptions(const char *icPath, const char *name) { (void)icPath; (void)name; return NULL; }
void *_loadPWorkbenches(const char *icPath, const char *name) { (void)icPath; (void)name; return NULL; }
void _unloadComponents(void) { }
