/* Stands in for user32.dll's GetSystemMenu and RemoveMenu (no window menus under Mono). */
int GetSystemMenu(int hwnd, int bRevert) { return 0; }
int RemoveMenu(int hMenu, int nPosition, int wFlags) { return 1; }
