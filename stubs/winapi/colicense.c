/* Stands in for COLICENSE.DLL (COCHECKOUTLICENSE / COCHECKINLICENSE, declared in C_App.vb), the
 * client of the maker's licence server. That server cannot be had, so this stand-in grants no
 * licence: every checkout is refused (FALSE) and a checkin has nothing to return. */

int COCHECKOUTLICENSE(char **sFeature, char **sVersion)
{
    return 0;
}

void COCHECKINLICENSE(char **sFeature)
{
}
