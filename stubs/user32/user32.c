/* Stands in for user32's GetActiveWindow on Linux: no active window. */
int GetActiveWindow(void) { return 0; }
