<!-- Reply of the sponsor server stand-in, which refuses every registration and password recall. -->
Username has not existed
