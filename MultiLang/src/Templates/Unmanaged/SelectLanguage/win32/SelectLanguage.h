// Multi-Language: lets the user pick the language of the user interface (dialog IDD_SELECTLANGUAGE). LoadSettingsAndShow,
// called at the start of InitInstance, shows it until a language has been chosen once, then sets the saved one.
// ShowSelectLanguage shows it again to switch the language while the program runs.
#pragma once
#include <windows.h>

void LoadSettingsAndShow(HINSTANCE hInstance);
bool ShowSelectLanguage(HINSTANCE hInstance, HWND hParent);
