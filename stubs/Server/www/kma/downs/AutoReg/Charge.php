<!-- Reply of the sponsor server stand-in, which refuses every charge code. -->
Invalid Charge Code
